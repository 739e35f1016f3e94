Option Compare Text
Option Explicit On
''' <summary>
''' Keeps a private copy of the area templates from the merged XDS, checks names and shorts, and
''' completes templates based on other templates. It saves the result and then drops the section
''' from the merged XDS.
''' </summary>
Friend Class CblvCmpAreaTempDefs
    '--- internal representation
    Private mobjXMLatd As New CdatXML
    Private mobjDefList As MSXML2.IXMLDOMNodeList
    Private mobjError As New CError
    Private mobjSpecFuns As CblvCmpSpecFuns
    '--- copy of last based-on area element used
    Private mobjLastBsOnElm As MSXML2.IXMLDOMElement
    Private mstrLastBsOnNm As String


    '--------------------------------------------------------------------------
    '--- Purpose:
    '--- Input:  -
    '--- Output: -
    Public Sub LoadAndComplete()

        Dim intIdx As Short
        Dim intIdxTempDef As Short
        Dim blnLoopOn As Boolean

        Dim strBasedOn As String
        Dim ErrorOne As CError

        Dim xdsDOC As CdatXDS = RpTransfer.rpCompleting.MergeXDS
        FillInFrom(xdsDOC.DOM)
        If mobjError.Number <> 0 Then Exit Sub
        If mobjDefList Is Nothing Then Exit Sub

        '[1] make all SHORT according to name  (1000314114 {08}, 1000314114 {09})

        For intIdx = 0 To CShort(mobjDefList.length - 1)

            '[TEST] name===short  ==> kill attr SHORT (1000314114 {20})
            If Not Me.mobjSpecFuns.IsNameValid(RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "name"), False) Then
                '[error] while defining as area template, concept:'X' - uncorrect name between tags
                '          <name></name>  (1000338158 {19})
                '[RpError] prepare error report
                mobjError.AdoptContent(Me.mobjSpecFuns.RpError)
                Exit Sub
            End If

            '---TEST - short  --> list presence , valid value  (1000314114 {20})
            If HasDefined(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "short") Then
                If Not Me.mobjSpecFuns.IsShortValid(RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "short")) Then
                    '[error] SHORT has incorrect value  (1000314114 {20})
                    '[RpError] prepare error report
                    mobjError.AdoptContent(Me.mobjSpecFuns.RpError)
                    Exit Sub
                End If
            End If
        Next


        '[2] test for double in area template's names
        For intIdx = 0 To CShort(mobjDefList.length - 1)
            ' A count above 1 means the name occurs more than once in the group. The first
            ' duplicate found stops the run with error 59.
            If mobjXMLatd.DocumentElement.selectNodes("./Area_Defs_Group/AreaDef[name='" & RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "name") & "']").length > 1 Then

                '[error]
                '   while defining as areas template:concept:'Y'- in AREA_DEFS_GROUP more than one element has...
                '   check property bldr, name must be distinct in the group (1000255498 {59})
                '[catch]
                ErrorOne = mobjError
                ErrorOne.ClassName = "CblvCmpAreaTempDefs"
                ErrorOne.Description = RpTransfer.rpLang("CblvCmpAreaTempDefs", 1, 1, 1, False, "", False) & RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "name") & RpTransfer.rpLang("CblvCmpAreaTempDefs", 1, 1, 2, False, "", False)
                ErrorOne.Number = 59
                ErrorOne.ProcedureName = "LoadAndComplete"
                ErrorOne.Reference = "/XDS/Area_Templates/Area_Defs_Group/AreaDef[name='" & RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "name") & "']"
                ErrorOne = Nothing
                Exit Sub
            End If
        Next


        '---Initial inserting of BASED-ON=''

        '---coruption of tempaltes basen-on concept in the XDS  (1000263939 {15})
        '---areas template without based-on parameter are completed
        '    now and marked as completed
        '   templates areas with based-on parameter > will complete later (1000263939 {13})
        For intIdx = 0 To CShort(mobjDefList.length - 1)
            ' Templates with no based-on need no inheritance. They are marked xcompleted and
            ' counted in intIdxTempDef, which the later loop compares with the list length.
            If RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "based-on") = "" Then
                If mobjError.Number <> 0 Then Exit Sub

                Me.mobjSpecFuns.SetDefParameter(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "xcompleted", "true", False, False, Nothing)
                intIdxTempDef = CShort(intIdxTempDef + 1)
            End If
        Next


        '---  processing areas templates with BASED-ON ATTRIBUTE presence (can be nested)

        blnLoopOn = True
        '---bug fix (1000263939{14})
        While intIdxTempDef < mobjDefList.length And blnLoopOn
            blnLoopOn = False

            '--- loop for out-of-order based-on parameters
            For intIdx = 0 To CShort(mobjDefList.length - 1)
                strBasedOn = RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "based-on")

                '--- only area templates with BASED-ON presence and not completed already
                If strBasedOn <> "" And RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "xcompleted") = "" Then

                    '--- test for presence name in based-on parameter  (1000263939 {20})
                    ' --> stop the procedure
                    If GetParameterValue(strBasedOn, "name") = "" Then
                        ErrorOne = mobjError
                        ErrorOne.ClassName = "CblvCmpAreaTempDefs"
                        ErrorOne.Description = RpTransfer.rpLang("CblvCmpAreaTempDefs", 1, 2, 1, False, "", False) & RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "name") & RpTransfer.rpLang("CblvCmpAreaTempDefs", 1, 2, 2, False, "", False) & strBasedOn & RpTransfer.rpLang("CblvCmpAreaTempDefs", 1, 2, 3, False, "", False)
                        ErrorOne.Number = 18
                        ErrorOne.ProcedureName = "LoadAndComplete"
                        ErrorOne.Reference = "/XDS/Area_Templates/Area_Defs_Group/AreaDef[name='" & RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "name") & "']"
                        ErrorOne = Nothing
                        Exit Sub
                    Else

                        '--- complete area attributes from based-on definition   
                        '   name, short, colour, descr, icon, style  /1000268478 {08}

                        '--- areas definitions can reffer to another templates

                        '--- old templates save compatibility (sorry for that) :
                        ' - definition come as a area (not areadef) without based-on
                        ' BUT with xcompleted='true'

                        '--- complete area by short-up ( descriptions takes over from area template )  
                        '  1000350204 {12}.

                        '==== start of new code
                        If GetParameterValue(strBasedOn, "xcompleted") = "true" Then

                            '---B6857, C6882, 1000323962 {10}, create value of SHORT from NAME
                            '   it is legal to complete the NAME PARAMETER even if is is incorrect
                            If Not HasDefined(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "short") Then
                                ' A missing short is derived from the name with ShortDownText
                                ' before the other parameters are copied.
                                Me.mobjSpecFuns.SetDefParameter(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "short", RpTransfer.rXdU.ShortDownText(RpTransfer.rpU.GetChildNdText(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "name")), False, False, Nothing)
                            End If

                            '---Copy Parameter >> appear-if , label, concept , descr ,edit-if, export-if, icon, order, secrecy-lev, 
                            '   section, style-of-label  (1000258785 {11}-{12},{19}-{23})
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "appear-if", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "label", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "concept", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "descr", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "edit-if", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "export-if", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "icon", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "order", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "secrecy-lev", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "section", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "style", strBasedOn, False)
                            BaseOneParameterOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "style-of-label", strBasedOn, False)

                            '--- update attrib  
                            '      (1000337854 {13} - {14})
                            If RpTransfer.rpU.GetAttribute(GetTempElm(strBasedOn), "update") <> "" Then
                                Me.mobjSpecFuns.SetUpdateAttrib(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), RpTransfer.rpU.GetAttribute(GetTempElm(strBasedOn), "update"))
                            End If
                            '------------


                            ' add mapping to application
                            ' (1000250719 {e} - {h})
                            BaseMappToAppOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), strBasedOn)


                            '===END of new>> not now it consturcts the area with content area in the same
                            '   time
                            '==== start of old code

                            ' add mapping
                            '(1000263939 {12})
                            BaseMappToOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), strBasedOn)

                            ' complete content children
                            '(1000263939 {17},{18})
                            BaseContentChildrenOn(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), strBasedOn)
                            ' A failed content merge stops the run before the template is marked
                            ' xcompleted.
                            If mobjError.Number <> 0 Then
                                Exit Sub
                            End If
                            ' completing of mapp-to is not part of BaseContentChildrenOn by now,
                            ' see to BaseMappToOn
                            '==========end of old

                            '--- mark as completed tempaltes definitions
                            Me.mobjSpecFuns.SetDefParameter(CType(mobjDefList(intIdx), MSXML2.IXMLDOMElement), "xcompleted", "true", False, False, Nothing)
                            ' Every completion adds one, so intIdxTempDef equals the list length
                            ' only when all templates are completed.
                            intIdxTempDef = CShort(intIdxTempDef + 1)
                            '---continue to look how the based-on defined in new defined area
                            blnLoopOn = True
                        End If
                    End If
                End If
                ' DoEvents lets the wizard take a stop request. It is checked after each template,
                ' and a stop ends the run with the error from bdGenerateError007.
                System.Windows.Forms.Application.DoEvents()
                If RpTransfer.rpFrmLdr.WizardStopEvent Then
                    mobjError.AdoptContent(RpTransfer.bdGenerateError007())
                    Exit Sub
                End If
            Next
        End While

        '---remove temp XML fraction


        '--- the NEXT IF CONSTRUCTION IS AN UPPER HALF OF AN HASATTR IF
        If intIdxTempDef < mobjDefList.length Then
            '---  put error report
            With mobjError
                .ClassName = "CblvCmpAreaTempDefs"
                '[error]
                '      rule: not all templates are completed either missing based-on or cycle in definitions
                '      check property bldr (1000263939 {19}, {20})
                '[catch]
                .Description = RpTransfer.rpLang("CblvCmpAreaTempDefs", 1, 3, 1, False, "", False)
                .Number = 19
                .ProcedureName = "LoadAndComplete"
            End With
        Else
            ' Save runs only when every template was completed.
            If Not mobjXMLatd.Save("", "", "", 0, "", False) Then
                mobjError.AdoptContent(mobjXMLatd.RpError)
            Else

                '--- services tempaltes are no more needed
                With RpTransfer.rpCompleting.MergeXDS.DOM
                    ' This removes the section only from the merged XDS. mobjXMLatd keeps its own
                    ' copy, so GetTempElm still works for CompleteAreaAttributes afterwards.
                    ' Removal runs only after a successful save.
                    .documentElement.removeChild(.selectSingleNode("/XDS/Area_Templates"))
                End With

            End If
        End If
    End Sub

    '--------------------------------------------------------------------------
    '--- Purpose:
    '--- Input:  -
    '--- Output: -
    Private Sub FillInFrom(ByRef objXds As MSXML2.DOMDocument60)

        ' Without an Area_Templates section, mobjXMLatd and mobjDefList are left unset.
        If objXds.selectNodes("/XDS/Area_Templates").length < 1 Then Exit Sub
        With mobjXMLatd
            .SetAsNew("devl-area-temps", "", "", 0, "", False)
            ' A deep clone is taken, so completing templates does not touch the merged XDS until
            ' the section is removed at the end.
            .AppendChild(CType(objXds.selectSingleNode("/XDS/Area_Templates").cloneNode(True), MSXML2.IXMLDOMElement))
            ' Paths on mobjXMLatd start at /Area_Templates, not /XDS, because the clone is the
            ' root of its own document.
            mobjDefList = .SelectNodes("/Area_Templates/Area_Defs_Group/AreaDef")
        End With
    End Sub

    '--- test if an Area Template has specified PARAMETER
    Public Function HasDefinedS(ByRef strArea As String, ByVal strParameterName As String) As Boolean
        Return HasDefined(GetTempElm(strArea), strParameterName)
    End Function

    '-- test if an Area Template element has specified PARAMETER
    Public Function HasDefined(ByRef objAreaElm As MSXML2.IXMLDOMElement, ByVal strParameterName As String) As Boolean
        ' A missing element yields False.
        If objAreaElm Is Nothing Then Exit Function
        Return Not (objAreaElm.selectSingleNode("./" & strParameterName) Is Nothing)
    End Function

    '--- template number
    Public ReadOnly Property Length() As Short
        Get
            ' The number of AreaDef elements found in the cloned section.
            Return CShort(mobjDefList.length)
        End Get
    End Property

    '---xml property
    Public ReadOnly Property XML() As String
        Get
            XML = mobjXMLatd.DOM.xml
        End Get
    End Property
    '---DOM property
    Public ReadOnly Property DOM() As MSXML2.DOMDocument60
        Get
            Return mobjXMLatd.DOM
        End Get
    End Property
    '--- error handling
    Public ReadOnly Property RpError() As CError
        Get
            Return mobjError
        End Get
    End Property
    '--- short version of GetParameterValue for TEMPLATE
    Public Function GetParameterValue(ByRef strArea As String, ByVal strParameterName As String) As String
        ' The text of the named child of the template found by GetTempElm.
        Return RpTransfer.rpU.GetChildNdText(GetTempElm(strArea), strParameterName)
    End Function

    '--- set  ONE PARAMETER  when based-on attrib is present
    Public Sub BaseOneParameterOn(ByRef objAreaDefElm As MSXML2.IXMLDOMElement, ByRef strParameterName As String, ByRef strBaseOnValue As String, Optional ByRef blnByNode As Boolean = False)

        If IsNothing(blnByNode) Then
            blnByNode = False
        End If
        ' A parameter the area already defines is kept. Nothing is copied when the template lacks
        ' it.
        If HasDefined(objAreaDefElm, strParameterName) Then Exit Sub
        If Not HasDefinedS(strBaseOnValue, strParameterName) Then Exit Sub

        '---by node-only copying
        If blnByNode Then
            ' By-node mode copies the whole child element from the template, not only its text.
            Me.mobjSpecFuns.SetDefParameter(objAreaDefElm, strParameterName, "", False, False, RpTransfer.rpU.GetChildElem(Me.GetTempElm(strBaseOnValue), strParameterName))
        Else
            Me.mobjSpecFuns.SetDefParameter(objAreaDefElm, strParameterName, GetParameterValue(strBaseOnValue, strParameterName), False, False, Nothing)
        End If

    End Sub

    '-- copy all children from area TEMPLATE to the area def that is based on this template
    '   facilities like mapp-to ,lang
    Public Sub BaseContentChildrenOn(ByRef objAreaElm As MSXML2.IXMLDOMElement, ByRef strBaseOnValue As String)

        Dim objContentElm As MSXML2.IXMLDOMElement

        If objAreaElm Is Nothing Then Exit Sub
        ' coding rule,  when bullet not empty <> 
        If strBaseOnValue = "" Then Exit Sub
        ' A content element is created when absent, so the template content has a target.
        objContentElm = CType(objAreaElm.selectSingleNode("content"), MSXML2.IXMLDOMElement)
        If objContentElm Is Nothing Then
            ' add content element if not present
            objContentElm = RpTransfer.rpU.InsertElm(objAreaElm, "content", False, Nothing, "", False)
        End If
        ' Names are completed before merging, because template children are matched to existing
        ' children by their name attribute.
        If Not Me.mobjSpecFuns.CompleteNamesOnBranch(objContentElm) Then
            '[error] when there is XDS testing after the XDS transformation into areas' definition
            '   Template definition: 1000155798 {4}
            '[forward]
            mobjError.AdoptContent(Me.mobjSpecFuns.RpError)
            mobjError.Reference = "/XDS/Area_Templates/Area_Defs_Group/AreaDef[name='" & RpTransfer.rpU.GetChildNdText(objAreaElm, "name") & "']"
        Else

            '---------actuall copy procedure
            BaseAreaChildrenOn(objContentElm, strBaseOnValue)
            ' intended error reason CODE fix
            '   the problem is that children needs 'order'+- to be copied in correct order
            '   this problems prevent execution of XDS, validation made it without those
            '   parameter but the identifyer action does not found the correct object
            '   use SpecFuns.SortChildrenByOrder and handle its error properly
            If Not Me.mobjSpecFuns.SortChildrenByOrder(objContentElm) Then
                '[forward]
                mobjError.AdoptContent(Me.mobjSpecFuns.RpError)
            End If
        End If
    End Sub

    '-- internal: access to RPXDS of the temaplte def element
    Public Function GetTempElm(ByRef strTempName As String) As MSXML2.IXMLDOMElement
        '---improvement part , fix log: 1000350204 >> 6-7
        If StrComp(strTempName, mstrLastBsOnNm, CompareMethod.Binary) = 0 Then
            Return Me.mobjLastBsOnElm
        End If
        GetTempElm = CType(mobjXMLatd.SelectSingleNode("/Area_Templates/Area_Defs_Group/AreaDef[name='" & strTempName & "']"), MSXML2.IXMLDOMElement)
        If GetTempElm IsNot Nothing Then
            mstrLastBsOnNm = strTempName
            Me.mobjLastBsOnElm = GetTempElm
        End If
        '---ehnacement end
    End Function

    '--- read mapp-to node from TEMPLATE def and give it to BasedOn area def
    Public Sub BaseMappToOn(ByRef objAreaElm As MSXML2.IXMLDOMElement, ByRef strBaseOnValue As String)

        Dim objMappElm As MSXML2.IXMLDOMElement


        If objAreaElm Is Nothing Then Exit Sub
        objMappElm = Me.GetTempElm(strBaseOnValue)
        If objMappElm Is Nothing Then Exit Sub

        ' A failed inherit takes over the SpecFuns error and points its reference at the derived
        ' area.
        If Not RpTransfer.rpCompleting.SpecFuns.InheritMappToChildren(objMappElm, objAreaElm) Then
            '[error]
            'XDS violating the rule if there is more then one mapp-to definiton in CONCEPT with the same STATUS,
            '' verification is done initially in validation proces
            'XDS is after transformation and check the coding rules violation,
            '' verification is done initially in validation process
            'MappTo definition: 1000173291 {20}
            '[forward]
            mobjError.AdoptContent(RpTransfer.rpCompleting.SpecFuns.RpError)
            mobjError.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objAreaElm)
        End If
    End Sub

    '--- read lang node from TEMPLATE def and give it to BasedOn area def
    Public Sub BaseLangOn(ByRef objAreaElm As MSXML2.IXMLDOMElement, ByRef strBaseOnValue As String)

        Dim objLangElm As MSXML2.IXMLDOMElement

        If objAreaElm Is Nothing Then Exit Sub
        objLangElm = Me.GetTempElm(strBaseOnValue)
        If objLangElm Is Nothing Then Exit Sub
        RpTransfer.rpCompleting.SpecFuns.TransferLangSubStruct(objLangElm, objAreaElm)

    End Sub

    '----- new   -- begin
    '--- copy all mapp-to-app nodes from TEMPLAE ELM
    Public Sub BaseMappToAppOn(ByRef objAreaElm As MSXML2.IXMLDOMElement, ByRef strBaseOnValue As String)

        Dim objMappNodeList As MSXML2.IXMLDOMNodeList
        Dim objMappElm As MSXML2.IXMLDOMElement
        Dim objNodeElm As MSXML2.IXMLDOMElement


        If objAreaElm Is Nothing Then Exit Sub
        objNodeElm = Me.GetTempElm(strBaseOnValue)
        If objNodeElm Is Nothing Then Exit Sub

        ' Each mapp-to-app of the template is deep-copied and appended to the end of the derived
        ' element, in addition to any it already has.
        objMappNodeList = objNodeElm.selectNodes("mapp-to-app")
        For Each objMappElm In objMappNodeList
            objAreaElm.appendChild(objMappElm.cloneNode(True))
        Next
    End Sub
    '----- new   -- end


    '-- copy content of CONTENT child of TEMPLATE def to CONTENT child of BasedOn area def
    Public Sub BaseAreaChildrenOn(ByRef objAreaNode As MSXML2.IXMLDOMNode, ByRef strBaseOnValue As String)

        Dim objLeaderElm As MSXML2.IXMLDOMElement
        Dim strName As String
        Dim objTempateElm As MSXML2.IXMLDOMElement
        Dim objNewNodeList As MSXML2.IXMLDOMNodeList
        Dim objNewNode As MSXML2.IXMLDOMElement
        Dim objCBLVCmpNew As _CblvCmpChild
        Dim objNodeElm As MSXML2.IXMLDOMElement
        Dim blnSortNode As Boolean = False

        '---mapping and lang defs are not needed, they will be completed in rules 
        objNodeElm = Me.GetTempElm(strBaseOnValue)
        If objNodeElm Is Nothing Then Exit Sub

        ' set update attrib on copied content
        Me.mobjSpecFuns.SetUpdateAttrib(objAreaNode, RpTransfer.rpU.GetChildNdAttr(Me.GetTempElm(strBaseOnValue), "content", "update"))


        '--- take ownerdef cannot be above because GetTempElm is used just before: (intended problems)  
        ' if no AppDef defined and AreaTempDefine.Name is created
        blnSortNode = (RpTransfer.rXdU.GetOwnerDefNode(objAreaNode, False).nodeName = "DocumentDef")

        ' -- get child elements  (not name but .//area and not element)
        objLeaderElm = Me.GetTempElm(strBaseOnValue)

        '--- loop for all children of the templete def
        objNewNodeList = objLeaderElm.selectNodes("./content/*[@*]")
        For Each objNewNode In objNewNodeList

            '--- complete ELEMENT which is has no CONTENT
            If Not Me.mobjSpecFuns.CompleteName(objNewNode) Then
                '[error]
                '      after transformation the template definition can not be completed by default: short, colour, descr, icon, style
                '       test applied initially is not valid in this case
                '       XDS definitions: 1000155798 {4},{5},{6}
                '[forward]
                mobjError.AdoptContent(Me.mobjSpecFuns.RpError)
                '[RpError] set reference
                mobjError.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objAreaNode)
                Exit Sub
            End If

            strName = CStr(objNewNode.getAttribute("name"))

            '--- apply it to the area fill from earlier definition   
            objTempateElm = CType(objAreaNode.selectSingleNode("./*[@name='" & strName & "']"), MSXML2.IXMLDOMElement)
            If objTempateElm Is Nothing Then
                '---try to impelement area copying without completion
                ' developer usage
                objTempateElm = CType(objAreaNode.appendChild(objNewNode.cloneNode(True)), MSXML2.IXMLDOMElement)

            Else

                '---same code as in the CblvCmpIdent.NewChild()
                Select Case objTempateElm.nodeName
                    Case "element"
                        objCBLVCmpNew = New CblvCmpElement
                    Case "area"
                        objCBLVCmpNew = New CblvCmpArea
                    Case "action"
                        objCBLVCmpNew = New CblvCmpAction
                    Case "text"
                        objCBLVCmpNew = New CblvCmpText
                    ' Any other node name ends the method, so the remaining template children are
                    ' not merged.
                    Case Else
                        Exit Sub
                End Select

                '===> 
                objCBLVCmpNew.SetEl(objTempateElm)
                objCBLVCmpNew.CompleteFromBase(objNewNode)
                '=== end
            End If
            '---end of code redundancy----------


            '--- when based on document,  reduce new element on mapp to app node
            If blnSortNode Then Me.mobjSpecFuns.ReduceMappToChildren(objTempateElm)
        Next
    End Sub

    '--------------------------------------------------------------------------
    '--- Purpose:
    '--- Input:  -
    '--- Output: -
    Public Sub CompleteAreaAttributes(ByRef objAreaToComplete As MSXML2.IXMLDOMElement)

        Dim strBasedOn As String
        Dim ErrorOne As CError

        '--TEST existence BASED-ON parameter
        If IsDBNull(objAreaToComplete.getAttribute("based-on")) Then Exit Sub

        '--- verify name parameter in based-on parameter
        strBasedOn = Trim(CStr(objAreaToComplete.getAttribute("based-on")))
        ' The template name must equal the based-on text. An empty or unknown name falls into the
        ' error branch.
        If GetParameterValue(strBasedOn, "name") <> strBasedOn Then

            '--- test for empty based-on and stop on empty based-on option
            If strBasedOn = "" And RpTransfer.rpSettings.AppSettings.StopOnEmptyBasedon Then

                ' not tested 
                ErrorOne = mobjError
                ErrorOne.ClassName = "CblvCmpAreaTempDefs"
                ErrorOne.Description = RpTransfer.rpLang("CblvCmpAreaTempDefs", 1, 4, 1, False, "", False) & objAreaToComplete.getAttribute("name") & RpTransfer.rpLang("CblvCmpAreaTempDefs", 1, 4, 2, False, "", False)
                ErrorOne.Number = 23
                ErrorOne.ProcedureName = "CompleteAreaAttributes"
                ErrorOne.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objAreaToComplete)
                ErrorOne = Nothing

            Else

                '--- area refers to not defined area template
                If Not strBasedOn = "" Then
                    ErrorOne = mobjError
                    ErrorOne.ClassName = "CblvCmpAreaTempDefs"
                    ErrorOne.Description = RpTransfer.rpLang("CblvCmpAreaTempDefs", 1, 5, 1, False, "", False) & objAreaToComplete.getAttribute("name") & RpTransfer.rpLang("CblvCmpAreaTempDefs", 1, 5, 2, False, "", False) & strBasedOn
                    ErrorOne.Number = 24
                    ErrorOne.ProcedureName = "CompleteAreaAttributes"
                    ErrorOne.Reference = RpTransfer.rXdU.GetSegmentWayInXDS(objAreaToComplete)
                    ErrorOne = Nothing
                End If
            End If

        Else

            '--- copy only if area attribute is not defined in XDS-elements
            If IsDBNull(objAreaToComplete.getAttribute("label")) Then objAreaToComplete.setAttribute("label", GetParameterValue(strBasedOn, "label"))
            If IsDBNull(objAreaToComplete.getAttribute("short")) Then objAreaToComplete.setAttribute("short", GetParameterValue(strBasedOn, "short"))
            If IsDBNull(objAreaToComplete.getAttribute("colour")) Then objAreaToComplete.setAttribute("colour", GetParameterValue(strBasedOn, "colour"))
            If IsDBNull(objAreaToComplete.getAttribute("descr")) Then objAreaToComplete.setAttribute("descr", GetParameterValue(strBasedOn, "descr"))
            If IsDBNull(objAreaToComplete.getAttribute("icon")) Then objAreaToComplete.setAttribute("icon", GetParameterValue(strBasedOn, "icon"))
            If IsDBNull(objAreaToComplete.getAttribute("style")) Then objAreaToComplete.setAttribute("style", GetParameterValue(strBasedOn, "style"))
        End If
    End Sub

    '--- function removes any update attribute in temaplte def which contain at
    ' least on element with update-ref. see recognizing bullet. the consequent
    ' compliting of update attribute in template definition will covered
    Public Sub ClearUpdateAttibutes()

        Dim nodeAttributed As MSXML2.IXMLDOMNodeList
        Dim nodeAttributedEl As MSXML2.IXMLDOMElement
        Dim blnSaveToDisc As Boolean = False

        ' remove update attribute - when it is area (so content is present ) and element has also
        ' update-ref attribute (so update attrib operates only with update-ref attrib)
        nodeAttributed = mobjXMLatd.SelectNodes("/Area_Templates/*/AreaDef[@update-ref]/descendant-or-self::*[@update]")
        ' This removes update from each AreaDef that has update-ref and from all its descendants.
        ' It must run before the update-ref loop, because the select depends on that attribute.
        For Each nodeAttributedEl In nodeAttributed
            nodeAttributedEl.removeAttribute("update")
            blnSaveToDisc = True
        Next

        '  here deleting update-ref where is ever present //AreaDef[update-ref]
        nodeAttributed = mobjXMLatd.SelectNodes("/Area_Templates/*/AreaDef[@update-ref]")
        ' This removes update-ref from every AreaDef that has it, after the update attributes have
        ' been cleared.
        For Each nodeAttributedEl In nodeAttributed
            nodeAttributedEl.removeAttribute("update-ref")
            blnSaveToDisc = True
        Next

        '--- save always
        If blnSaveToDisc Then
            If Not mobjXMLatd.Save("", "", "", 0, "", False) Then
                mobjError.AdoptContent(mobjXMLatd.RpError)
                Exit Sub
            Else

            End If
        Else
            '---in the case of error no saving is present
        End If
    End Sub

    '--- technical:  set area attributed , most XDS template elements are also area
    Private Sub SetOneAreaAttribute(ByRef objArea As MSXML2.IXMLDOMElement, ByRef strAttributeName As String)

        Dim strBasedOn As String

        strBasedOn = CStr(objArea.getAttribute("based-on"))

        If IsDBNull(objArea.getAttribute(strAttributeName)) Then
            ' The attribute is copied only when the area lacks it and its based-on template
            ' defines it.
            If HasDefinedS(strBasedOn, strAttributeName) Then
                objArea.setAttribute(strAttributeName, GetParameterValue(strBasedOn, strAttributeName))
            End If
        End If
    End Sub
    Private Sub Class_Initialize_Renamed()

        ' SpecFuns is shared with rpCompleting and taken once at construction.
        mobjSpecFuns = RpTransfer.rpCompleting.SpecFuns
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
End Class
