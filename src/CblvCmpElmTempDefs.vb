Option Compare Text

Friend Class CblvCmpElmTempDefs
    'Version 9.0.0, August 16 of 2005.
    'Objective: CblvCmpElmTempDefs will manage the CblvCmp add-in working collection
    Private mobjXMLetd As CdatXML 'XML class for a persisted XML table of element template definitions.
    Private mobjDefList As MSXML2.IXMLDOMNodeList 'XDS code list of element template definitions.
    Private mobjError As CError
    Private mobjElementToComplete As MSXML2.IXMLDOMElement
    Private mobjSpecFuns As CblvCmpSpecFuns
    Private mobjLastBsOnElm As MSXML2.IXMLDOMElement
    Private mstrLastBsOnNm As String

    Public Sub LoadAndComplete()
        'Loads in memory the element definitions to be completed and the definitions they are based on, if any.
        'Completes the definitions. Writes the result to the table in NoAssignment.
        Dim j1 As Short = 0, i As Short
        Dim blnNotDone As Boolean
        Dim strParametersBase As String

        FillInFrom(RpTransfer.rpCompleting.MergeXDS.DOM)
        If mobjError.Number <> 0 OrElse Me.mobjDefList Is Nothing Then Exit Sub

        'Validate names. No spaces allowed.
        For i = 0 To Me.mobjDefList.length - 1
            If mobjSpecFuns.IsNameValid(RpTransfer.rpU.GetChildNdText( _
                                   CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "name"), False) = False Then
                mobjError.AdoptContent(mobjSpecFuns.RpError)
                Exit Sub
            End If
            If Me.HasDefined(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "short") Then
                'Validate short name
                If mobjSpecFuns.IsShortValid( _
                                RpTransfer.rpU.GetChildNdText(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "short")) = False Then
                    mobjError.AdoptContent(mobjSpecFuns.RpError)
                    Exit Sub
                End If
            End If
        Next i
        'Validate names do not repeat
        For i = 0 To Me.mobjDefList.length - 1
            ' The definition itself is one match, so a count above one means another definition
            ' has the same name.
            If mobjXMLetd.DocumentElement.selectNodes( _
               "./Element_Defs_Group/ElementDef[name='" & RpTransfer.rpU.GetChildNdText(CType(mobjDefList.Item(i), MSXML2.IXMLDOMElement), "name") & "']").length > 1 Then
                With mobjError
                    .ClassName = "CblvCmpElmTempDefs"
                    .Description = RpTransfer.rpLang("CblvCmpElmTempDefs", 1, 1, 1, , , ) & _
                                    RpTransfer.rpU.GetChildNdText(CType(mobjDefList.Item(i), MSXML2.IXMLDOMElement), "name") & _
                                        RpTransfer.rpLang("CblvCmpElmTempDefs", 1, 1, 2, , , )
                    .Number = 58
                    .ProcedureName = "LoadAndComplete"
                    .Reference = "/XDS/Element_Templates/Element_Defs_Group/ElementDef[name='" & RpTransfer.rpU.GetChildNdText(CType(mobjDefList.Item(i), MSXML2.IXMLDOMElement), "name") & "']"
                End With
                Exit Sub
            End If
        Next i
        'Complete based on XDS. Write result to mobjXMLetd
        For i = 0 To Me.mobjDefList.length - 1
            ' Definitions with no based-on have nothing to inherit, and they are counted in j1
            ' before the passes start. Every chain must start from one of them.
            If RpTransfer.rpU.GetChildNdText(CType(mobjDefList.Item(i), MSXML2.IXMLDOMElement), "based-on") = "" Then
                'This defitnion is not based on another defintion. Make sure it is tagged as completed.
                CompleteSelectNames(mobjDefList.Item(i))
                If mobjError.Number <> 0 Then Exit Sub
                mobjSpecFuns.SetDefParameter(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "xcompleted", "true")
                j1 += 1
            End If
        Next i

        blnNotDone = True
        ' Repeats full passes until every definition is completed or a pass completes none.
        ' Example: C based on B, B based on A, listed C, B, A. A is done above (j1=1), pass 1
        ' skips C and completes B (j1=2), and pass 2 completes C (j1=3). A cycle such as A based
        ' on B and B based on A completes nothing in a pass, so the loop ends and the check after
        ' it reports error 11.
        Do While Not j1 >= Me.mobjDefList.length And Not blnNotDone = False
            'There should be a correct number of jumps, never repeating a definition.
            blnNotDone = False
            ' A definition whose base was completed earlier in the same pass is completed in that
            ' pass too, so the number of passes depends on list order.
            For i = 0 To Me.mobjDefList.length - 1
                strParametersBase = RpTransfer.rpU.GetChildNdText(CType(mobjDefList.Item(i), MSXML2.IXMLDOMElement), "based-on")
                If strParametersBase <> "" And _
                    RpTransfer.rpU.GetChildNdText(CType(mobjDefList.Item(i), MSXML2.IXMLDOMElement), "xcompleted") = "" Then
                    'Has a base on and is not completed yet.
                    If GetParameterValue(strParametersBase, "name") = "" Then
                        'The base on template has no valid name.
                        With mobjError
                            .ClassName = "CblvCmpElmTempDefs"
                            .Description = RpTransfer.rpLang("CblvCmpElmTempDefs", 1, 2, 1, , , ) & _
                                     RpTransfer.rpU.GetChildNdText(CType(mobjDefList.Item(i), MSXML2.IXMLDOMElement), "name") & _
                                        RpTransfer.rpLang("CblvCmpElmTempDefs", 1, 2, 2, , , ) & strParametersBase & _
                                           RpTransfer.rpLang("CblvCmpElmTempDefs", 1, 2, 3, , , )
                            .Number = 9
                            .ProcedureName = "LoadAndComplete"
                            .Reference = "/XDS/Element_Templates/Element_Defs_Group/ElementDef[name='" & RpTransfer.rpU.GetChildNdText(CType(mobjDefList.Item(i), MSXML2.IXMLDOMElement), "name") & "']"
                        End With
                        Exit Sub
                    ElseIf GetParameterValue(strParametersBase, "xcompleted") = "true" Then
                        'Complete!
                        'Make sure short name is there and do not allow repeating short names.
                        If Not Me.HasDefined(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "short") Then
                            'The short name is not defined. Add short name default.
                            mobjSpecFuns.SetDefParameter(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), _
                               "short", _
                               RpTransfer.rXdU.ShortDownText(RpTransfer.rpU.GetChildNdText(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "name")))
                        End If
                        'BaseOneParameterOn requires target node to be a CblvCmpElmTempDefs.ElementDef node, the parameter
                        'name and the parameter value are strings. The fourth parameter is optional and defaults
                        '==False.
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "label", strParametersBase)
                        ' Each parameter is copied only when this definition lacks the child
                        ' element. The base is already completed, so values that came from further
                        ' up a chain are passed on here too.
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "label-for-table", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "concept", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "descr", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "place-holder", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "data", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "input", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "icon", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "initial", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "custom-temp", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "lexicon", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "mapp-to", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "secrecy-lev", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "section", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "style", strParametersBase)
                        BaseOneParameterOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "style-of-label", strParametersBase)
                        'Take care of the update attribute
                        If RpTransfer.rpU.GetAttribute(GetTempElm(strParametersBase), "update") <> "" Then
                            mobjSpecFuns.SetUpdateAttrib( _
                               CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), RpTransfer.rpU.GetAttribute(GetTempElm(strParametersBase), "update"))
                        End If
                        ' Any of these three calls can set mobjError, and the single check that
                        ' follows covers all of them.
                        CompleteSelectNames(mobjDefList.Item(i))
                        BaseMappToOn(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), strParametersBase)
                        BaseSelectOn(mobjDefList.Item(i))
                        If mobjError.Number <> 0 Then Exit Sub
                        mobjSpecFuns.SetDefParameter(CType(Me.mobjDefList.item(i), MSXML2.IXMLDOMElement), "xcompleted", "true")
                        j1 += 1
                        blnNotDone = True
                    End If
                End If
                ' Lets the wizard handle a stop click. It is checked once for each definition in
                ' each pass.
                System.Windows.Forms.Application.DoEvents()
                If RpTransfer.rpFrmLdr.WizardStopEvent Then
                    'The abort button has been clicked.
                    mobjError.AdoptContent(RpTransfer.bdGenerateError007())
                    Exit Sub
                End If
            Next i
        Loop
        If j1 < Me.mobjDefList.length Then
            'Element Templates should ALL be copmleted!
            With mobjError
                .ClassName = "CblvCmpElmTempDefs"
                .Description = RpTransfer.rpLang("CblvCmpElmTempDefs", 1, 3, 1, , , )
                .Number = 11
                .ProcedureName = "LoadAndComplete"
            End With
            Exit Sub
        Else
            ' The table is saved only when every definition is completed. On any earlier exit
            ' nothing is written.
            If Not Me.mobjXMLetd.Save("", "", "", 0, "", ) Then
                mobjError.AdoptContent(Me.mobjXMLetd.RpError)
            Else
                ' Element_Templates is removed from the merged XDS only after a successful save.
                ' If the save fails, the XDS keeps it.
                RpTransfer.rpCompleting.MergeXDS.DOM.documentElement.removeChild( _
                         RpTransfer.rpCompleting.MergeXDS.DOM.selectSingleNode("/XDS/Element_Templates"))
            End If
        End If
    End Sub

    Private Sub FillInFrom(ByRef objXds As MSXML2.DOMDocument60)
        'Complete the members of the current class from an existing object's members
        'Validate existance of Element Templates
        If objXds.selectNodes("/XDS/Element_Templates").length < 1 Then 'Nothing to do. Forget it.
            Exit Sub
        End If
        Me.mobjXMLetd.SetAsNew("devl-elem-temps") 'Create a new XML table
        ' A deep clone, so completing the definitions changes only the table and not the merged
        ' XDS. This is also why the XDS node can be removed after saving.
        Me.mobjXMLetd.AppendChild( _
            CType(objXds.selectSingleNode("/XDS/Element_Templates").cloneNode(True), MSXML2.IXMLDOMElement))
        'Create the element definitions list.
        Me.mobjDefList = Me.mobjXMLetd.SelectNodes("/Element_Templates/Element_Defs_Group/ElementDef")
    End Sub

    Public Function HasDefinedS(ByRef strElement As String, ByVal strParameterName As String) As Boolean
        'Returns True if the parameter value is defined False if it is not.
        'The parameter is given as a String
        HasDefinedS = Me.HasDefined(GetTempElm(strElement), strParameterName)
    End Function
    Public Function HasDefined(ByRef objElement As MSXML2.IXMLDOMElement, ByVal strParameterName As String) As Boolean
        'Returns True if the parameter value is defined False if it is not.
        'The parameter is given as an IXMLDOMElement. Its value is taken from the strParameter value. Rules defined for specific parameters are not considered here.
        If objElement Is Nothing Then
            'No element, no parameter. Return false.
            HasDefined = False
            Exit Function
        End If
        ' Only the presence of the child element is tested. An empty child counts as defined and
        ' stops inheritance of that parameter.
        HasDefined = objElement.selectSingleNode("./" & strParameterName) IsNot Nothing
    End Function
    Public ReadOnly Property Length() As Short
        Get
            Return CShort(Me.mobjDefList.length)
        End Get
    End Property
    Public ReadOnly Property XML() As String
        Get
            'Returns the XML string representing the table.
            Return Me.mobjXMLetd.DOM.xml()
        End Get
    End Property
    Public ReadOnly Property RpError() As CError
        Get
            Return Me.mobjError
        End Get
    End Property
    Public Function GetParameterValue(ByRef strElement As String, ByVal strParameterName As String) As String
        'Return the value of the subelement of the requested ElementDef parameter.
        'Used only to read the parameters' values, not the explicit definitions.
        'The element will be based-on the id or the name of the element template definition.
        GetParameterValue = RpTransfer.rpU.GetChildNdText(GetTempElm(strElement), strParameterName)
    End Function
    Public Sub BaseOneParameterOn(ByRef objElemDef As MSXML2.IXMLDOMElement, ByRef strParameterName As String, ByRef strBaseOnValue As String, Optional ByRef blnByNode As Boolean = False)
        'If the objElemDef element template has not defined the strParameter parameter, defines the parameter value
        'based-on the value given in strBaseOnParametersValues.
        If IsNothing(blnByNode) Then blnByNode = False
        'If the parameter is already defined at this node, do not change it.
        If Me.HasDefined(objElemDef, strParameterName) Then Exit Sub
        ' The base is looked up by name through GetTempElm. If no value is found there, the child
        ' is left without the parameter.
        If Me.HasDefinedS(strBaseOnValue, strParameterName) Then
            If blnByNode Then
                'In this case, the value is not passed as a string but as an IXMLDOMElement.
                mobjSpecFuns.SetDefParameter(objElemDef, strParameterName, "", False, False, _
                               RpTransfer.rpU.GetChildElem(GetTempElm(strBaseOnValue), strParameterName))
            Else
                mobjSpecFuns.SetDefParameter(objElemDef, strParameterName, GetParameterValue(strBaseOnValue, strParameterName))
            End If
        End If
    End Sub
    Public Sub CompleteSelectNames(ByRef objElementNode As MSXML2.IXMLDOMNode)
        'Add the element name to the select if there is a select in the element definition.
        Dim objSelect As MSXML2.IXMLDOMElement, lstOptions As MSXML2.IXMLDOMNodeList, objOption As MSXML2.IXMLDOMElement, strName As String
        ' An ElementDef gives its name from a child element, an element gives it from an
        ' attribute, and any other node gives error 25.
        If objElementNode.nodeName = "ElementDef" Then
            strName = objElementNode.selectSingleNode("./name").text()
        ElseIf objElementNode.nodeName = "element" Then
            strName = RpTransfer.rpU.GetAttribute(CType(objElementNode, MSXML2.IXMLDOMElement), "name")
        Else
            With Me.mobjError
                .ClassName = "CblvCmpElmTempDefs"
                .Description = RpTransfer.rpLang("CblvCmpElmTempDefs", 1, 4, 1, , , )
                .Number = 25
                .ProcedureName = "CompleteSelectNames"
            End With
            Exit Sub
        End If
        objSelect = CType(objElementNode.selectSingleNode("./select"), MSXML2.IXMLDOMElement)
        If objSelect Is Nothing Then
            Exit Sub
        End If
        ' An existing select name is kept. Only a missing or empty one is set to the element name.
        If RpTransfer.rpU.GetAttribute(objSelect, "name") = "" Then
            objSelect.setAttribute("name", strName)
        End If
        ' The XPath literal is in double quotes so that it can contain the apostrophe. Only
        ' options whose content has one are selected.
        lstOptions = objElementNode.selectNodes("./select/option[contains(@content,""'"")]")
        For Each objOption In lstOptions
            ' The option text is set from the content attribute with straight apostrophes turned
            ' into typographic ones. The attribute itself keeps the original.
            objOption.text = Replace(CStr(objOption.getAttribute("content")), "'", "’")
        Next
    End Sub

    Public Function GetTempElm(ByRef strTempName As String) As MSXML2.IXMLDOMElement
        'Gets the Template from the XML object. The cache permits doing the operation less expensively in some cases.
        'It checks wether the defintion has ever been selected to base on before
        If StrComp(strTempName, mstrLastBsOnNm, CompareMethod.Binary) = 0 Then
            GetTempElm = mobjLastBsOnElm
        Else
            GetTempElm = CType(Me.mobjXMLetd.SelectSingleNode( _
                        "/Element_Templates/Element_Defs_Group/ElementDef[name='" & strTempName & "']"), MSXML2.IXMLDOMElement)
            ' A failed lookup returns Nothing and leaves the cached entry in place.
            If GetTempElm IsNot Nothing Then 'If element is not defined, do not reset.
                mstrLastBsOnNm = strTempName
                ' The cached node is the live node in the table, so changes made to it are seen by
                ' later hits.
                mobjLastBsOnElm = GetTempElm
            End If
        End If
    End Function
    Public Sub BaseMappToOn(ByRef objElemElm As MSXML2.IXMLDOMElement, ByRef strBaseOnValue As String)
        'Transfers the mapp_to data from the base on element and the new defined element. It is done as a recursive process.
        If objElemElm Is Nothing Then
            Exit Sub
        End If
        Dim objBaseOnElm As MSXML2.IXMLDOMElement = _
         CType(Me.mobjXMLetd.SelectSingleNode("/Element_Templates/Element_Defs_Group/ElementDef[name='" & strBaseOnValue & "']"), MSXML2.IXMLDOMElement)
        ' A base that is not found is skipped without an error.
        If objBaseOnElm Is Nothing Then Exit Sub
        ' A failure is adopted into mobjError and the sub returns normally. Callers must check
        ' mobjError.
        If Not RpTransfer.rpCompleting.SpecFuns.InheritMappToChildren(objBaseOnElm, objElemElm) Then
            mobjError.AdoptContent(RpTransfer.rpCompleting.SpecFuns.RpError)
        End If
    End Sub
    Public Sub BaseLangOn(ByRef objElemElm As MSXML2.IXMLDOMElement, ByRef strBaseOnValue As String)
        'Transfers the lang data from the base on element and the new defined element.
        If objElemElm Is Nothing Then
            Exit Sub
        End If
        Dim objBaseOnElm As MSXML2.IXMLDOMElement = _
         CType(Me.mobjXMLetd.SelectSingleNode("/Element_Templates/Element_Defs_Group/ElementDef[name='" & strBaseOnValue & "']"), MSXML2.IXMLDOMElement)
        If objBaseOnElm Is Nothing Then Exit Sub
        RpTransfer.rpCompleting.SpecFuns.TransferLangSubStruct(objBaseOnElm, objElemElm)
    End Sub
    Public Sub BaseSelectOn(ByRef objElementNode As MSXML2.IXMLDOMNode)
        'Transfers the select data from the base on element and the new defined element.
        Dim strBaseOn As String
        If objElementNode.nodeName = "ElementDef" Then
            ' An ElementDef must have a based-on child here. LoadAndComplete calls this only for
            ' definitions whose based-on is not empty.
            strBaseOn = objElementNode.selectSingleNode("./based-on").text()
        ElseIf objElementNode.nodeName = "element" Then
            strBaseOn = Trim(RpTransfer.rpU.GetAttribute(CType(objElementNode, MSXML2.IXMLDOMElement), "based-on"))
        Else
            With Me.mobjError
                .ClassName = "CblvCmpElmTempDefs"
                .Description = RpTransfer.rpLang("CblvCmpElmTempDefs", 1, 5, 1, , , )
                .Number = 27
                .ProcedureName = "BaseSelectOn"
            End With
            Exit Sub
        End If
        mobjSpecFuns.BaseOnElementSelect(CType(objElementNode, MSXML2.IXMLDOMElement), GetTempElm(strBaseOn))
    End Sub
    Public Sub ClearUpdateAttibutes()
        'Removes all update and update-ref attributes.
        'There is no need to use the special attribute method update-ref.
        Dim lstElemTemps As MSXML2.IXMLDOMNodeList
        Dim objElement As MSXML2.IXMLDOMElement
        Dim blnDone As Boolean = False
        ' Update is removed first, because this query selects only ElementDefs that still carry
        ' update-ref. Removing update-ref first would make it find nothing.
        lstElemTemps = mobjXMLetd.SelectNodes("/Element_Templates/*/ElementDef[@update-ref]/descendant-or-self::*[@update]")
        For Each objElement In lstElemTemps
            objElement.removeAttribute("update")
            blnDone = True
        Next
        lstElemTemps = mobjXMLetd.SelectNodes("/Element_Templates/*/ElementDef[@update-ref]")
        For Each objElement In lstElemTemps
            objElement.removeAttribute("update-ref")
            blnDone = True
        Next
        ' The table is saved only if some attribute was removed.
        If blnDone Then
            If Not Me.mobjXMLetd.Save("", "", "", 0, "", ) Then
                mobjError.AdoptContent(Me.mobjXMLetd.RpError)
            Else
                'Do not notify
            End If
        Else
            'Nothing to do.
        End If
    End Sub
    Private Sub Class_Initialize_Renamed()
        ' Uses the SpecFuns instance owned by rpCompleting, so errors it records are read from
        ' that same instance through RpError.
        Me.mobjSpecFuns = RpTransfer.rpCompleting.SpecFuns
    End Sub
    Public Sub New()
        MyBase.New()
        Me.mobjXMLetd = New CdatXML 'XML class for a persisted XML table of element template definitions.
        Me.mobjError = New CError
        Class_Initialize_Renamed()
    End Sub
End Class
