Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports MSXML2
Partial Friend Class CblvDesignXDS

    Private mobjDat As CDatDesignedXDS 'data object
    Private mobjSpecFuns As CblvCmpSpecFuns

    '----- references to the elements of the XDS Design form --------
    'array of property nodes selected (in CmpPsdList) to be displayed:
    Private mobjPsdSgmArr() As IXMLDOMElement
    Private mobjEmptyArr() As IXMLDOMElement ' empty array
    'Boolean indicating whether there any property selected as PSD component of mobjDisplNode:
    Private mblnAnyPsdSgmInArray As Boolean
    Private mobjDisplElm As IXMLDOMElement 'the XMLNode to be focused on
    Private mstrInDocSegmRef As String 'name/ref of the PsD segment to display in the CmpInDoc text box (if...Displ1...)
    Private mblnOpenOnAdd As Boolean 'Flag indicating the child-detail-frame should be opened on adding of a child if TRUE
    Private mlngActChngCode As Long 'the actual change code for updating the LastChng property/attribut of the modified XMLElement node
    Private mlngLstChngCode As Long 'the last change code for checking whether there was a modification from the last update action
    '----- variables used by RcrsFindSchemaXmlNode ----
    Private mstrListNames As String 'a child element node name;a list of names of the element nodes selected in the FindStrtPrpLst listbox 
    Private mblnFndInDef As Boolean 'Flag indicating that an element was found in the BaseElementList
    Private mstrFndXPath As String 'XPath expression selecting the Element recursively
    Private mstrFndValue As String 'the value of the actual found node
    Private mstrFndPrpNm As String
    Private mstrSrcRef As String 'path/file name (and server's addresss) of the processed XDS file
    Private mstrDefRef As String 'path/file name (and server's addresss) of the XDSSch.XML file
    Private mstrHlpRef As String 'path/file name (and server's addresss) of the *_HelpXDS.XML file
    Private mstrErr As String
    '  conditions describing what a direct listable child should be
    Private Const mstrListConds As String = "contains(name(), 'Template') or contains(name(), 'Def')"
    'string to provide the conditions (within a set structure) for Children to be displayed in the DisplayListView
    Private mstrConds As String

    'It makes the textual string for a comment understandable fo the conditions to be displayed 
    Public Function SchmComment _
        (Optional ByRef objRefElm As IXMLDOMElement = Nothing) As String
        'returns a comment as string

        SchmComment = RpTransfer.rpLang("CblvDesignXDS", 1, 1, 1, False, "", False)
        ' objRefElm is ByRef, so a caller's variable that holds Nothing receives the displayed
        ' element.
        If objRefElm Is Nothing Then objRefElm = mobjDisplElm
        If objRefElm Is Nothing Then Exit Function

        SchmComment = mobjDat.GetSchemaComment(objRefElm.nodeName)
        ' An element without a schema comment gets the generic text, never "".
        If SchmComment = "" Then SchmComment = RpTransfer.rpLang("CblvDesignXDS", 1, 2, 1, False, "", False)

    End Function

    Public Function SchmGetTipNode(ByVal strEditType As String) As IXMLDOMElement
        'Checking the conditions for the given strEditType and returning the tip element whose condition is met

        Dim objTipNdLst As IXMLDOMNodeList
        Dim objTipNd As IXMLDOMElement
        Dim objActNd As IXMLDOMElement
        Dim strArea As String

        objActNd = mobjDisplElm

        SchmGetTipNode = Nothing

        If strEditType = "" Or objActNd Is Nothing Then Exit Function

        'determining the schema node describing the properties and content of the displayed model's element node 
        If Not objActNd.selectSingleNode("ancestor::services") Is Nothing Then
            strArea = "services"
        ElseIf Not objActNd.selectSingleNode("ancestor::content") Is Nothing Then
            strArea = "content"
        ElseIf SchmIsNodeDefinition(objActNd) Then
            strArea = "definition"
        Else
            GoTo EXIT_SchmGetTipNode
        End If

        Try
            'getting tip nodes matching strEditType and strArea 
            objTipNdLst = mobjDat.SchemaDoc.selectNodes("/*/design-tips/" & strEditType & "/tip[@area='" & strArea & "']")
            'if any node found then look for a proper node (with the good CONDITION attribute):
            For Each objTipNd In objTipNdLst
                ' Each tip's "condition" attribute is spliced in as an XPath predicate on the
                ' displayed element, so it must be a valid predicate expression. The first tip in
                ' document order whose condition holds wins. If a condition throws, the search
                ' stops and Nothing is returned, because every earlier pass had left the result at
                ' Nothing.
                SchmGetTipNode = objActNd.selectSingleNode("self::*[" & objTipNd.getAttribute("condition") & "]")
                If Not SchmGetTipNode Is Nothing Then
                    ' The result briefly held the matched displayed element only as a test. It is
                    ' replaced here by the tip element itself, which is what callers get.
                    SchmGetTipNode = objTipNd
                    GoTo EXIT_SchmGetTipNode
                End If 'If Not objTipNd Is Nothing Then
            Next 'For Each objTipNd In objTipNdLst
        Catch ex As Exception
        End Try

EXIT_SchmGetTipNode:
    End Function

    Public Function SchmDoTipOperation(ByRef strOperation As String) As Boolean
        'Do the operators (in strOperation) on the objActNd XMLElement node according to the set-prop method.

        Dim objActNd As IXMLDOMElement
        Dim arrTipOperations() As String
        Dim strOp As String
        Dim lngC As Long
        Dim strPrpName As String
        Dim strNewValue As String
        Dim objProp As IXMLDOMElement

        objActNd = mobjDisplElm
        SchmDoTipOperation = False

        If strOperation = "" Then Exit Function
        ' Operations are separated by ";", so a value can never contain ";". For example,
        ' "set-prop:Mode:auto;set-prop:Size:10" runs two assignments. The result is True if at
        ' least one assignment succeeded.
        arrTipOperations = Split(strOperation, ";")

        For lngC = 0 To UBound(arrTipOperations)
            strOp = rpU.SubstrBefore(arrTipOperations(lngC), ":")
            ' Option Compare Text makes this match case-insensitive. Operation names other than
            ' "set-prop" are silently ignored.
            Select Case strOp
                Case "set-prop"
                    'set the actual node's specified property to the given value
                    strPrpName = rpU.SubstrBetween(arrTipOperations(lngC), ":")
                    strNewValue = rpU.SubstrAfter(rpU.SubstrAfter(arrTipOperations(lngC), ":"), ":")
                    ' Reset on each pass so the node from the previous operation is not handed to
                    ' the next call.
                    objProp = Nothing
                    If EdtRecordProperty(strPrpName, strNewValue, objProp) Then SchmDoTipOperation = True
            End Select
        Next 'For lngC = 0 To Ubound(arrTipOperations)

    End Function

    Public Function SchmPropCaption(ByRef strName As String, _
                ByRef strPartName As String) As String
        'returns the caption of the property strName (regarding the part strPartName)

        SchmPropCaption = SchmGetPropRegardingParType("caption", GetPropertyNode(strName, "", Nothing), strPartName)
    End Function

    Public Function SchmPropCategory(ByRef strName As String) As String
        'returns the category of the property strName ("setting" if none is given)

        SchmPropCategory = SchmGetPropRegardingParType("category", GetPropertyNode(strName, "", Nothing), "")
        ' "setting" is the category used when the schema gives none.
        If SchmPropCategory = "" Then SchmPropCategory = "setting"

    End Function

    Public Function SchmPropSyntax(ByRef strName As String, _
                ByRef strPartName As String) As String
        'returns syntax expression for the node strName and for the part strPartName (if given) 

        SchmPropSyntax = rpU.GetAttribute(mobjDat.GetPropertyElm(strName, strPartName), "syntax")
    End Function

    Public Function SchmIsParentNodeDefinition(ByRef objElem As IXMLDOMElement) As Boolean
        Dim objNd As IXMLDOMElement
        If objElem Is Nothing Then Return False
        If objElem.parentNode Is Nothing Then Return False
        objNd = SchmGetElem(objElem.parentNode.nodeName)
        ' True only when the parent's schema description sits directly under "definitions". An
        ' element without a parent or a schema entry gives False.
        Return Not objNd Is Nothing AndAlso objNd.parentNode.nodeName = "definitions"
    End Function

    Public Function SchmNotExternalDefinition(ByRef objXdsElem As IXMLDOMElement, _
                Optional ByRef blnMakeEditAlertOnTrue As Boolean = False) As Boolean
        'returns true if objXdsElem is NOT an External Definition having "extern" attribute
        If objXdsElem Is Nothing Then Return False
        ' Returns True when neither the element nor any ancestor is External_Definitions.
        ' Otherwise the alert is optional and the result stays False.
        If objXdsElem.selectNodes("ancestor-or-self::External_Definitions[1]").length = 0 Then Return True
        If blnMakeEditAlertOnTrue Then _
            MsgBox(RpTransfer.rpLang("CblvDesignXDS", 1, 3, 1, False, "", False), , rpData.Caption)

    End Function

    Public Function SchmIsNodeDefinition(ByRef objElem As IXMLDOMElement) As Boolean
        Dim objNd As IXMLDOMElement
        If objElem Is Nothing Then Return False
        objNd = SchmGetElem(objElem.nodeName)
        ' Same rule as SchmIsParentNodeDefinition, applied to the element itself.
        Return Not objNd Is Nothing AndAlso objNd.parentNode.nodeName = "definitions"
    End Function

    Public Function SchmPossibleAsParent(ByRef objParent As IXMLDOMElement, ByRef objRefElm As IXMLDOMElement, _
                Optional ByRef blnCheckSpace As Boolean = False) As Boolean

        Dim objSpecificElm As IXMLDOMElement
        'checks if an element of the type of objParent could/can have a child of the type of objRefElm
        'if blnCheckSpace the function checks if (because of the "multi" attribute of objRefElm's schema) there is free space in objParent for another child
        If objParent Is Nothing Or objRefElm Is Nothing Then Return False

        ' An element from the schema document is its own schema description. A design element is
        ' looked up in the schema by its name.
        If objRefElm.ownerDocument.documentElement.nodeName = "xds-schema" Then
            'the referred node is the document's top element (at The Base Element Schema level)
            objSpecificElm = objRefElm
        Else
            'the referred node is NOT the document top element
            'getting the referred node's schema description. Obviously the referred node is there is at least in one structure.
            objSpecificElm = SchmGetElem(objRefElm.nodeName)
            'no schema description for the referred node so get out of here
            If objSpecificElm Is Nothing Then Exit Function
        End If

        ' A child-of entry without an @as attribute counts as an element child, the same as
        ' @as='element'.
        SchmPossibleAsParent = rpU.HasReferedNode(objSpecificElm, "child-of[.='" & objParent.nodeName & "' and (@as='element' or not(@as))]")  'element as child

        If SchmPossibleAsParent And blnCheckSpace Then
            'The possible parent element and looking for a possible space for a similar child in existing parent!
            'In the Definitions (Data_Structures and External_Definitions) just one instance can be created!
            If rpU.GetAttribute(objSpecificElm, "multi") <> "true" And objParent.selectNodes(objSpecificElm.nodeName).length > 0 Then
                'if already exists exactly such a structure, which schema says just one instance of it is allowed and the parent is a Definition!
                SchmPossibleAsParent = False
            End If 'If CheckSpace Then
        End If 'If SchmPossibleAsParent And blnChkSpace Then
    End Function ' Function SchmPossibleAsParent(ByRef objParent As IXMLDOMElement, ByRef objRefElm As IXMLDOMElement, Optional ByRef blnCheckSpace As Boolean = False) As Boolean

    'checking if the given element can/does have the given property
    Public Function SchmHasPropertyLike _
        (ByRef objElem As IXMLDOMElement _
                , Optional ByRef strPropName As String = "") As String
        'returns 
        'strPropName="" ... noting (only "") or list of properties (with their form) that objElem could have
        'strPropName= <property> ... "" if <property> can not be objElem's property or <property>'s form like itself or other name

        Dim objNd As IXMLDOMElement

        SchmHasPropertyLike = ""
        If objElem Is Nothing Then Exit Function

        If strPropName = "" Then
            'getting the property-list what objElem can have
            SchmHasPropertyLike = rpU.GetAttribute(SchmGetElem(objElem.nodeName), "properties-like")
        Else
            'checking if <property> could occur in objElem and what form has it in objElem
            objNd = mobjDat.SchemaDoc.selectSingleNode("/*/properties/*[name()='" & strPropName & _
                        "']/child-of[.='" & objElem.nodeName & "']")
            ' Returns the "as" form of the property within this element, or "" when the schema
            ' lists no child-of entry for it.
            SchmHasPropertyLike = rpU.GetChildNdText(objNd, "@as")
        End If

    End Function
    Public Function SchmIsItCsvProperty _
        (Optional ByRef objPropNd As IXMLDOMNode = Nothing _
                , Optional ByRef strPropName As String = "") As Boolean

        'returns if strPropName (if given ) or objPropNd ( if given ) is a CSV property

        If strPropName = "" Then
            If objPropNd Is Nothing Then Exit Function
            ' strPropName is ByRef, so the caller's variable receives the node name.
            strPropName = objPropNd.nodeName
        End If
        ' The "[text]" pseudo-property is never split into separate values.
        If strPropName = "[text]" Then Return False

        Return VB.IIf(rpU.GetAttribute _
                (mobjDat.SchemaDoc.selectSingleNode("/*/properties/*[name()='" & strPropName & "']") _
                , "csv") = "true", True, False)

    End Function

    Public Function SchmIsItScsvProperty _
        (Optional ByRef objPropNd As IXMLDOMNode = Nothing _
                , Optional ByRef strPropName As String = "") As Boolean

        'returns if strPropName (if given ) or objPropNd ( if given ) is a SCSV property

        If strPropName = "" Then
            If objPropNd Is Nothing Then Exit Function
            strPropName = objPropNd.nodeName
        End If
        If strPropName = "[text]" Then Return False

        Return VB.IIf(rpU.GetAttribute _
                (mobjDat.SchemaDoc.selectSingleNode("/*/properties/*[name()='" & strPropName & "']") _
                , "scsv") = "true", True, False)

    End Function

    Public Function SchmIsThePropertyParticular _
        (Optional ByRef objPropNd As IXMLDOMNode = Nothing _
                , Optional ByRef strPropName As String = "") As Boolean
        'returns if objPropNd ( if <> Nothing ) has a content with attribute "content"="parts"

        If objPropNd Is Nothing Then
            If strPropName = "" Then Exit Function
        Else
            ' A given node takes precedence over strPropName and overwrites the caller's variable,
            ' since it is ByRef.
            strPropName = objPropNd.nodeName
        End If

        If rpU.GetAttribute(mobjDat.GetPropertyElm(strPropName, ""), "content") = "parts" Then Return True

    End Function

    Public Function SchmGetPropElem _
        (ByRef objPropNd As IXMLDOMNode _
                , Optional ByRef strPartName As String = "") As IXMLDOMElement
        'returns the schema item of the Property objActPrpNd (and with the part name strPartName)

        SchmGetPropElem = Nothing
        If objPropNd Is Nothing Then Exit Function
        SchmGetPropElem = mobjDat.GetPropertyElm(objPropNd.nodeName, strPartName)

    End Function

    Public Function SchmGetKeyWordNdLst _
        (ByRef objPropNd As IXMLDOMNode _
                , Optional ByRef strPartName As String = "") As IXMLDOMNodeList
        'returns a list of names of parts to be attached to the property-button as menu-items
        'action depends on the objActNd (which element is focused) and objActPrp (which property row is selected)

        Dim objNd As IXMLDOMElement
        Dim strEntryCont As String

        ' This default node list comes from a path that selects nothing in the schema. Callers get
        ' a list, never Nothing, when content is empty or unrecognised.
        SchmGetKeyWordNdLst = mobjDat.SchemaDoc.selectNodes("/*/xxx")
        objNd = SchmGetPropElem(objPropNd, strPartName)
        strEntryCont = rpU.GetAttribute(objNd, "content")

        If strEntryCont = "" Then
            Exit Function
        ElseIf strEntryCont = "parts" Then
            SchmGetKeyWordNdLst = objNd.selectNodes("parts/*")
        ElseIf strEntryCont = "keyword" Then
            ' The "{number}" option is a placeholder, not a key word, so it is kept out of the
            ' menu.
            SchmGetKeyWordNdLst = objNd.selectNodes("key-words/option[.!='{number}']")
        ElseIf strEntryCont = "function" Then
            SchmGetKeyWordNdLst = SchmGetAllowedFnNdLst(objPropNd, strPartName)
        End If
    End Function

    Public Function SchmGetAllowedFnNdLst _
        (ByRef objPropNd As IXMLDOMNode _
                , Optional ByRef strPartName As String = "") As IXMLDOMNodeList
        'returns a list of allowed functions (of an empty list)

        Dim objNd As IXMLDOMElement
        Dim strConditions As String 'Conditions for A FunctionList
        Dim strFnType As String
        Dim arrFnTypes() As String
        Dim intC As Short

        objNd = SchmGetPropElem(objPropNd, strPartName)
        ' The predicate is left open on purpose and closed by the "]" added in the final select.
        ' For example, allowed-fns "xpath script" gives "[@universal = 'yes' or @xpath='yes' or
        ' @script='yes']". Unknown type words are ignored.
        strConditions = "[@universal = 'yes'" 'start the filter with this condition.
        'get a list of the allowed types of functions, (uses a specially formatted text (may be an empty list)
        strFnType = rpU.GetAttribute(objNd, "allowed-fns")
        If Not strFnType = "" Then
            arrFnTypes = Split(strFnType, " ")
            'create a list of functions to add to the main list

            For intC = 0 To UBound(arrFnTypes)
                Select Case arrFnTypes(intC)
                    Case "xpath"
                        strConditions = strConditions & " or @xpath='yes'"
                    Case "script"
                        strConditions = strConditions & " or @script='yes'"
                    Case "query"
                        strConditions = strConditions & " or @query='yes'"
                    Case "admin"
                        strConditions = strConditions & " or @admin='yes'"
                End Select

            Next
        End If

        'Now add variables that have been declared in the design
        'Need the design's Variables property
        'For each variable, add the appropriate function listing to the FnListElem.

        'get the variables listing (they are held in the Property[variables])
        'For each variable, build a function for the FnListElem
        SchmGetVarsNdLst(objPropNd, strPartName)

        'Finish off the list and return it.
        SchmGetAllowedFnNdLst = rpData.FnListElem.selectNodes("/fns:functions/fns:function" & strConditions & "]")
    End Function

    Private Sub SchmGetVarsNdLst _
        (ByRef objPropNd As IXMLDOMNode _
                , Optional ByRef strPartName As String = "")
        'Purpose:
        '   To make sure there is a good list of VARIABLES in the FnListElem (function element)
        '
        'Approach:
        '   Clear the list of any entries that are "marked" as variables
        '   Read the variables property and extract the variables
        '   for each variable, add the appropriate element for the FnListElem

        'get a reference to the property that tells us the allowed functions


        Dim objNd As IXMLDOMElement
        Dim objOldVars As IXMLDOMNodeList
        Dim strVarRaw As String
        Dim arrVars() As String
        Dim strFnRefs As String
        Dim strFnName As String
        Dim strFnType As String
        Dim arrFnPrts() As String
        Dim arrFnVals() As String
        Dim intC As Short
        Dim intF As Short

        objNd = SchmGetPropElem(objPropNd, strPartName)

        'First clear out the current list of variables from the FnListElem
        'The old variable entries in FnListElem are marked with Var="yes"

        objOldVars = rpData.FnListElem.selectNodes("*[local-name()='function' and @var='yes']")
        'now remove them all.
        For intC = 0 To objOldVars.length - 1
            rpData.FnListElem.removeChild(objOldVars.Item(intC))
        Next

        'Now pick up the variables property
        'Variables are extracted from the Property[variables] property
        'the variables property is separated by pipes

        strVarRaw = VB.Trim(rpU.GetAttribute(objNd, "qko-add-ons"))
        ' The variables come from the property's "qko-add-ons" attribute, separated by "|". Old
        ' entries are already removed at this point, so an empty attribute leaves no variables.
        If strVarRaw = "" Then Exit Sub 'nothing to do
        arrVars = Split(strVarRaw, "|")

        For intF = 0 To UBound(arrVars)
            'The variable entry should be in the form of a function entry
            'but it may have errors, so review it.

            arrVars(intF) = VB.Trim(arrVars(intF))
            ' A braced entry holds "~"-separated parts. The first part selects the handling,
            ' "owner" or "branch", and for "owner" the third part ("all" or "parts") sets how the
            ' found values are read. An "owner" entry therefore needs at least three parts.
            If VB.Left(arrVars(intF), 1) = "{" Then
                strFnRefs = rpU.PickUpFromBackets(arrVars(intF), True)
                arrFnPrts = Split(strFnRefs, "~")
                Select Case arrFnPrts(0) 'check if the actual element parts have special meaning
                    Case "owner"
                        'add the owner relative XPath loc and create some entries by test value
                        objNd = rpU.GetParentElement(objPropNd)
                        strFnRefs = VB.Trim(SelectRefTextBySchemaSpecif _
                                (objNd, strFnRefs, "", False, False))
                        'strFnRefs contains a semicolon-separated list of the found entries
                        If strFnRefs = "" Then Exit Sub
                        arrFnVals = Split(strFnRefs, ";")
                        strFnType = arrFnPrts(2)
                        Select Case strFnType
                            Case "all" 'get all values possible
                                For intC = 0 To UBound(arrFnVals)
                                    If InStr(1, arrFnVals(intC), "=") > 0 Then
                                        ' Only the name before "=" is kept. For example, "Mode=1"
                                        ' adds the variable "$Mode".
                                        arrFnVals(intC) = rpU.SubstrBefore(arrFnVals(intC), "=")
                                    End If
                                    AddAVarFn(arrFnVals(intC), "", False)
                                Next
                            Case "parts" 'get name: value pairs
                                For intC = 0 To UBound(arrFnVals)
                                    ' Values here are read as "type:name". For example,
                                    ' "string:Title" adds "$Title" with return-type "string".
                                    strFnName = rpU.SubstrAfter(arrFnVals(intC), ":")
                                    strFnType = rpU.SubstrBefore(arrFnVals(intC), ":")
                                    AddAVarFn(strFnName, strFnType, False)
                                Next
                        End Select
                    Case "branch" 'branch variables are not handled
                        MsgBox(RpTransfer.rpLang("CblvDesignXDS", 1, 4, 1, False, "", False))
                        ' A "branch" entry shows the message and stops the loop. Entries after it
                        ' are skipped.
                        Exit For
                End Select
            Else
                ' Plain entries are added as written, without the "$" prefix, and get the
                ' alternate description text.
                AddAVarFn(arrVars(intF), "", True)
            End If
        Next

    End Sub


    Private Sub AddAVarFn _
            (ByRef strName As String _
                , Optional ByRef strType As String = "" _
                , Optional ByVal blnSkipCC As Boolean = False)
        Dim objFunLE As IXMLDOMElement
        If VB.Trim(strName) = "" Then Exit Sub
        ' A return type of "of" means no variable entry is made. Blank names are skipped as well.
        If VB.Trim(strType) = "of" Then Exit Sub
        ' strName is ByRef, so the "$" prefix also changes the caller's variable or array element.
        If VB.Left(VB.Trim(strName), 1) <> "$" And Not blnSkipCC Then _
            strName = "$" & VB.Trim(strName)

        objFunLE = rpU.InsertElm(rpData.FnListElem, "function", False, Nothing, "", False)
        ' The var='yes' mark is what SchmGetVarsNdLst uses to find and remove these entries on the
        ' next refresh.
        objFunLE.setAttribute("var", "yes")
        objFunLE.setAttribute("name", strName)
        objFunLE.setAttribute("return-type", strType)
        objFunLE.setAttribute("descr", RpTransfer.rpLang("CblvDesignXDS", 1, 5, VB.IIf(blnSkipCC, 2, 1), False, "", False))
        ' universal='yes' puts every variable in every function list, whatever the property's
        ' allowed-fns. The other flags are "no" so variables are never matched through a specific
        ' type only.
        objFunLE.setAttribute("universal", "yes")
        objFunLE.setAttribute("script", "no")
        objFunLE.setAttribute("xpath", "no")
        objFunLE.setAttribute("query", "no")
        objFunLE.setAttribute("admin", "no")
    End Sub

    Private Function SchmIsRemovable _
        (ByRef objRefElm As IXMLDOMElement) As Boolean
        'checking whether the objRefElm could/can/must get removed from existing structure
        'False means removing NOT allowed according to the "required" attribute of objRefElm.

        If objRefElm Is Nothing Then Exit Function

        ' Because of Option Compare Text, "required" values like "TRUE" also block removal.
        If objRefElm.ownerDocument.documentElement.nodeName = "xds-schema" Then
            If rpU.GetAttribute(objRefElm, "required") = "true" Then GoTo NOT_REMOVABLE
        ElseIf rpU.GetAttribute(SchmGetElem(objRefElm.nodeName), "required") = "true" Then
            GoTo NOT_REMOVABLE
        End If

        SchmIsRemovable = True
        Exit Function

NOT_REMOVABLE:
        SchmIsRemovable = False

    End Function
    Private Function SchmNavigationPossible _
         (ByRef objRefElm As IXMLDOMElement) As Boolean
        'checking whether navigation to the objRefElm is possible
        'False means navigation NOT allowed according to the "navig-denied" attribute of objRefElm.

        If objRefElm Is Nothing Then Exit Function

        ' "navig-denied" is read from the element itself in the schema document, and from its
        ' schema description in a design document.
        If objRefElm.ownerDocument.documentElement.nodeName = "xds-schema" Then
            If rpU.GetAttribute(objRefElm, "navig-denied") = "true" Then GoTo NOT_POSSIBLE
        ElseIf rpU.GetAttribute(SchmGetElem(objRefElm.nodeName), "navig-denied") = "true" Then
            GoTo NOT_POSSIBLE
        End If

        SchmNavigationPossible = True
        Exit Function

NOT_POSSIBLE:
        SchmNavigationPossible = False

    End Function

    Public Function SchmPotencialChildNamesArray _
    (Optional ByVal strParentName As String = "" _
    , Optional ByRef blnNoneProperties As Boolean = False) As String()
        'creating a list (STRING VECTOR) of element nodes which are children of strParentName
        'The function gives back strParentName followed by a list of spec elements which have strParentName as parent
        'if blnNoneProperties = False get all kinds of possible children else get all structures having as parent element node strParentName
        'if strParentName = "" gives all possible children of the currently displayed element node

        Dim lstChilds As IXMLDOMNodeList
        Dim objChild As IXMLDOMElement
        Dim strPropDels As String 'string of "[properties]" to filter out "properties" nodes
        ' Starts as a zero-length array. Element 0 is always the parent name, or "" when there is
        ' no displayed element.
        Dim strRetArray(-1) As String
        'here the parent is the currently selected node, if "" is given as argument
        If strParentName = "" Then
            If Not CheckDisplNd() Then
                ' an error condition
                rpU.AddStringToArray(strRetArray, "", False, False, False)
                GoTo Exit_SchmPotencialChildNamesArray
            End If
            strParentName = mobjDisplElm.nodeName
        End If
        'Avoiding properties got as structures for "Empty/End" node creating  
        '       And filters out the not permitted non property node names
        If blnNoneProperties Then
            strPropDels = "[name() != 'properties']"
        End If

        'add the element whose children are wanted
        rpU.AddStringToArray(strRetArray, strParentName, False, False, False)

        'getting the schema definitions for the children of the displayed element
        lstChilds = mobjDat.SchemaDoc.selectNodes("/*/*" & strPropDels & _
                        "/*[child-of[.='" & strParentName & _
                        "' and (@as='element' or not(@as))]]")

        For Each objChild In lstChilds
            rpU.AddStringToArray(strRetArray, objChild.nodeName, False, False, False)
        Next

Exit_SchmPotencialChildNamesArray:

        SchmPotencialChildNamesArray = strRetArray

    End Function

    Public Function SchmIsItLikePropName(ByRef strName As String) As Boolean

        ' An empty name counts as a possible start of any property name.
        If strName = "" Then
            SchmIsItLikePropName = True
        ElseIf Not mobjDat.SchemaDoc.selectNodes("/*/properties/*[starts-with(name(), '" & _
        Replace(strName, "'", "´") & "')]").length = 0 Then 'property name can start with such string
            SchmIsItLikePropName = True
        End If

    End Function

End Class
