' Compares a new XDS document against an original one and marks the new document in place with
' "update" attributes ("new", "properties", "structure") and "deep-chng" flags, then saves it.
' MarkChangesInMergeXds first calls PrepareComparator, which loads the schema and builds
' pipe-delimited property-name lists. It then compares the group definitions as content and runs
' five definition phases through MarkChangesInSpecificXdsDefinitions, which pairs definitions by
' name and hands each pair to MarkChangesInDefNode and the recursive MarkChangesInContentNode. All
' methods share the two documents, the name lists and the error flags, so PrepareComparator must
' run before any comparison. In replication mode with error cumulation, an error is written onto
' the failing node as a stop reason and the comparison goes on. The final result is then False.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Imports System.Windows.Forms


Friend Class CblvXdsComparator

    Private mobjSpecFuns As CblvCmpSpecFuns
    Private mobjSchema As CdatXML
    Private mobjError As CError
    Private mobjDatOrigXDS As CdatXDS
    Private mobjDatNewXDS As CdatXDS
    ''' <summary>
    ''' Pipe-delimited list of schema properties that appear as attributes, such as "|a|b|"; it is
    ''' searched for "|name|", so a name cannot match inside a longer name.
    ''' </summary>
    Private mstrValidPropertieNames As String
    Private mblnUseTemporNames As Boolean
    ''' <summary>
    ''' Same format for properties that appear as child elements; children with these names are
    ''' compared by text as parameters and are never recursed into.
    ''' </summary>
    Private mstrValidParamNames As String
    ''' <summary>
    ''' Filled only in replication mode; otherwise it stays "|", so no attribute is exempt from
    ''' counting as a change.
    ''' </summary>
    Private mstrNoImpactPrNames As String
    Private mstrDeepChangeProps As String   'list of Properties that if changed the whole def is considered as strucutraly changed
    Private mblnForReplication As Boolean
    ''' <summary>
    ''' True only when replicating and the StopOnErrCumulation setting is on; errors then become
    ''' stop reasons on the node instead of aborting the comparison.
    ''' </summary>
    Private mblnErrCumulation As Boolean
    ''' <summary>
    ''' Set by CheckForStopReason whenever an error is absorbed; reset in PrepareComparator, and
    ''' makes MarkChangesInMergeXds return False even after a successful save.
    ''' </summary>
    Private mblnAnyHidenError As Boolean

    ''' <summary>
    ''' Only creates the helpers; the schema is loaded later, on each call to PrepareComparator.
    ''' </summary>
    Public Sub New()
        mobjSpecFuns = New CblvCmpSpecFuns
        mobjSchema = New CdatXML
        mobjError = New CError
    End Sub

    ''' <summary>
    ''' Returns False without changes unless both documents exist and are loaded. The references are
    ''' kept, so the marks land in the caller's objDatNewXds DOM. Returns True only when every phase
    ''' passes (or errors are cumulated), the save succeeds and no stop reason was recorded.
    ''' </summary>
    Public Function MarkChangesInMergeXds(ByRef objDatNewXds As CdatXDS, ByRef objDatOrigXds As CdatXDS, _
            Optional ByVal blnUseTemporNames As Boolean = False, Optional ByVal blnForReplication As Boolean = False) As Boolean

        Dim objElmDef As MSXML2.IXMLDOMElement
        Dim objLboDefElm As MSXML2.IXMLDOMElement
        Dim strPath As String
        Dim blnSuccess As Boolean

        blnSuccess = False
        ' check if the object files are loaded
        ' Bug 2692
        If objDatNewXds Is Nothing Or objDatOrigXds Is Nothing Then Exit Function

        If objDatNewXds.Loaded = False Or objDatOrigXds.Loaded = False Then Exit Function

        Me.mobjDatOrigXDS = objDatOrigXds
        Me.mobjDatNewXDS = objDatNewXds


        ' Must come before any comparison: it loads the schema, fills the name lists and clears
        ' mblnAnyHidenError from any earlier run.
        If Me.PrepareComparator(blnUseTemporNames, blnForReplication) = False Then Exit Function

        With Me.mobjDatNewXDS
            objElmDef = .SelectSingleNode("/XDS/Group_Definitions")
        End With
        With Me.mobjDatOrigXDS
            objLboDefElm = .SelectSingleNode("/XDS/Group_Definitions")
        End With

        ' A failed phase aborts only when errors are not cumulated; with cumulation the remaining
        ' phases still run.
        If Me.MarkChangesInContentNode(objElmDef, objLboDefElm) = False Then
            If Me.mblnErrCumulation = False Then Exit Function
        End If

        ' ELEMENT TEMPLATES
        strPath = "/XDS/Element_Templates/Element_Defs_Group/ElementDef"
        ' The phase number 1 to 5 is used only in the progress text "(n/5)".
        If Me.MarkChangesInSpecificXdsDefinitions(strPath, 1) = False Then
            If Me.mblnErrCumulation = False Then Exit Function
        End If

        ' Area TEMPLATES
        strPath = "/XDS/Area_Templates/Area_Defs_Group/AreaDef"
        If Me.MarkChangesInSpecificXdsDefinitions(strPath, 2) = False Then
            If Me.mblnErrCumulation = False Then Exit Function
        End If

        ' Document TEMPLATES
        strPath = "/XDS/Document_Templates/Document_Defs_Group/DocumentDef"
        If Me.MarkChangesInSpecificXdsDefinitions(strPath, 3) = False Then
            If Me.mblnErrCumulation = False Then Exit Function
        End If

        ' Final Document REFERENCES
        strPath = rXdU.XdsFinalDocRef
        If Me.MarkChangesInSpecificXdsDefinitions(strPath, 4) = False Then
            If Me.mblnErrCumulation = False Then Exit Function
        End If

        ' INTERFACE (SECONDARY) DEFINITIONS
        strPath = "/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef"
        If Me.MarkChangesInSpecificXdsDefinitions(strPath, 5) = False Then
            If Me.mblnErrCumulation = False Then Exit Function
        End If

        ' Set before saving, so absorbed stop reasons yield False even though the marked document
        ' is still saved.
        MarkChangesInMergeXds = Not mblnAnyHidenError

        With objDatNewXds
            ' On save failure the document's error is copied into RpError and the result is forced
            ' to False.
            If .Save("complete") = False Then
                MarkChangesInMergeXds = False
                With Me.mobjError
                    .AdoptContent(mobjDatNewXDS.RpError)
                End With
                Exit Function
            End If
        End With

        ' Without hidden errors the function returns True here and leaves RpError as it was;
        ' otherwise a summary error is filled and the result stays False.
        If Not mblnAnyHidenError Then Exit Function

        With Me.mobjError
            .ClassName = "CblvCmpMaster"
            .Description = rpLang("CblvCmpDocumentDefs", 2, 8, 1) _
                        & vbCrLf & rpLang("CblvCmpDocumentDefs", 2, 8, 2)
            .Number = 10902
            .ProcedureName = "MarkChangesInMergeXds"
            .Reference = ""
        End With

    End Function


    ''' <summary>
    ''' Marks each named InterfaceDef in objDatItfs as "new" unless an InterfaceDef with the same
    ''' name text exists in objDatItfsLbo, in which case the pair is compared. Error cumulation is
    ''' off here, so the first failed comparison returns False. Nothing is saved.
    ''' </summary>
    Public Function MarkChangesInInterfaces(ByRef objDatItfs As CdatXML, ByRef objDatItfsLbo As CdatXML) As Boolean

        Dim objElmNewItf As MSXML2.IXMLDOMElement
        Dim objElmOrigItf As MSXML2.IXMLDOMElement
        Dim objElmListNewItfs As MSXML2.IXMLDOMNodeList
        Dim strPath As String
        Dim objElm As MSXML2.IXMLDOMElement

        If Me.PrepareComparator(False, False) = False Then Exit Function

        ' get all the SECONDARY ITF definitions
        With objDatItfs
            strPath = "/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name]"
            objElmListNewItfs = .SelectNodes(strPath)
        End With

        For Each objElm In objElmListNewItfs

            'IF the itf is not SECONDARY but same exists in the ORIGINAL XDS then set to not-secondary
            With objDatItfsLbo
                ' Exact match on the name child's text of the current new interface.
                strPath = "/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name='" _
                        & rpU.GetChildNdText(objElm, "name") & "']"
                objElmOrigItf = .SelectSingleNode(strPath)
            End With

            ' Set first and removed only when a counterpart is found, so unmatched interfaces end
            ' up as "new".
            objElm.setAttribute("update", "new")

            If Not (objElmOrigItf Is Nothing) Then
                objElm.removeAttribute("update")
                If Me.MarkChangesInDefNode(objElm, objElmOrigItf) = False Then
                    Exit Function
                End If
            End If

        Next

        MarkChangesInInterfaces = True

    End Function



    Private Function PrepareComparator(Optional ByVal blnUseTemporNames As Boolean = False,
            Optional ByVal blnForReplication As Boolean = False, Optional ByVal strImpact As String = "") As Boolean

        Dim lngIndex As Long, objElmListProperties As MSXML2.IXMLDOMNodeList
        Dim objElmProperty As MSXML2.IXMLDOMElement, strQuery As String
        Dim objElmListDeepChangeProp As MSXML2.IXMLDOMNodeList
        Dim objElm As MSXML2.IXMLDOMElement
        Dim strImpactCond As String

        PrepareComparator = False

        With Me.mobjSchema
            If .Load("dsg-xds-schema") = False Then
                Me.mobjError.AdoptContent(mobjSchema.RpError)
                Exit Function
            End If
        End With

        strImpactCond = ""
        If strImpact <> "" Then strImpactCond = " and impact[.='" & strImpact & "']"

        Me.mblnUseTemporNames = blnUseTemporNames

        Me.mblnAnyHidenError = False

        Me.mblnForReplication = blnForReplication
        ' Cumulation needs both replication mode and the application setting.
        Me.mblnErrCumulation = ((Me.mblnForReplication) And (rpSettings.AppSettings.StopOnErrCumulation))

        ' fill the mstrValidPropertieNames - 2 times (properties & elements) the list
        With Me.mobjSchema
            strQuery = "/xds-schema/properties/*[child-of[@as[.='attribute']]" & strImpactCond & "]"
            objElmListProperties = .SelectNodes(strQuery)
        End With

        ' The list starts with "|" and each name is followed by "|": names A and B give "|A|B|".
        mstrValidPropertieNames = "|"
        For Each objElmProperty In objElmListProperties
            mstrValidPropertieNames = mstrValidPropertieNames & objElmProperty.nodeName & "|"
        Next

        With Me.mobjSchema
            strQuery = "/xds-schema/properties/*[child-of[@as[.='element']]" & strImpactCond & "]"
            objElmListProperties = .SelectNodes(strQuery)
        End With

        Me.mstrValidParamNames = "|"
        For Each objElmProperty In objElmListProperties
            Me.mstrValidParamNames = mstrValidParamNames & objElmProperty.nodeName & "|"
        Next

        ' get all NO-impact properties into list  - this values are not counted as structure change
        With Me.mobjSchema
            ' This query has no impact filter, so it ignores strImpact.
            strQuery = "/xds-schema/properties/*[@no-update-impact[.='true']]"
            objElmListProperties = .SelectNodes(strQuery)
        End With

        Me.mstrNoImpactPrNames = "|"
        For Each objElmProperty In objElmListProperties
            ' The loop always runs but adds names only in replication mode.
            If mblnForReplication Then
                Me.mstrNoImpactPrNames = mstrNoImpactPrNames & objElmProperty.nodeName & "|"
            End If
        Next

        ' get all properties that triggers deep change into list
        With Me.mobjSchema
            ' The deep-change list is taken from any schema section, not only from properties.
            strQuery = "/xds-schema/*/*[@deep-chng='true']"
            objElmListDeepChangeProp = .SelectNodes(strQuery)
        End With

        mstrDeepChangeProps = "|"
        For Each objElm In objElmListDeepChangeProp
            mstrDeepChangeProps = mstrDeepChangeProps & objElm.nodeName & "|"
        Next

        PrepareComparator = True

    End Function

    ''' <summary>
    ''' Two passes. The first gives every original definition without a non-empty name child a
    ''' generated name, so the name lookups in the second pass can find it. The second pass walks
    ''' the new definitions, resolves each name, looks up the original with the same name, and marks
    ''' the definition "new" or compares the pair. Returns False on a non-cumulated error or a user
    ''' stop.
    ''' </summary>
    Private Function MarkChangesInSpecificXdsDefinitions(ByRef strDefsPath As String, ByVal lngPhase As Long) As Boolean

        Dim objElmDef As MSXML2.IXMLDOMElement
        Dim objLboDefElm As MSXML2.IXMLDOMElement
        Dim objElmListDefs As MSXML2.IXMLDOMNodeList
        Dim strDefName As String
        Dim strAttName As String
        Dim shtPrcStep As Short
        Dim shtPercent As Short
        Dim shtShowPerc As Short
        Dim sngPrcStep As Single
        Dim lngIteration As Integer

        shtPrcStep = 0 : shtShowPerc = 0 : sngPrcStep = 0 : lngIteration = 0

        MarkChangesInSpecificXdsDefinitions = False

        ' loop thought all Definitions in original XDS and give a name to those that have none
        objElmListDefs = mobjDatOrigXDS.SelectNodes(strDefsPath)

        For Each objElmDef In objElmListDefs

            ' A non-empty name child exists, so nothing is changed.
            If Not objElmDef.selectSingleNode("name[.!='']") Is Nothing Then
            Else
                Me.mobjSpecFuns.SetDefParameter(objElmDef, "name", Me.mobjSpecFuns.PrepareName(objElmDef, True, False, Me.mblnUseTemporNames, 3))
            End If

        Next

        objElmListDefs = mobjDatNewXDS.SelectNodes(strDefsPath)

        ' Percent per definition: 4 definitions give 25 each; an empty list gives 100, but the
        ' loop then does not run.
        If Me.mblnForReplication Then
            If objElmListDefs.length = 0 Then
                sngPrcStep = 100
            Else
                sngPrcStep = CSng(100 / objElmListDefs.length)
            End If
        End If

        For Each objElmDef In objElmListDefs
            If Me.mblnForReplication Then
                lngIteration = lngIteration + 1
                ' With 3 definitions the step is 33.33 and the rounded values are 33, 67, 100. The
                ' UI is updated only when the rounded percent rises, so 400 definitions (0.25
                ' each) give about one update per whole percent.
                shtPercent = CShort(System.Math.Round(sngPrcStep * lngIteration, 0))
                If (shtPrcStep < shtPercent) Then
                    Call frmMain.WizardChangeLastItem(rpLang("CblvCmpMaster", 3, 19, 1) & " (" & lngPhase & "/5) - " & shtPercent & "%")
                    ' A user stop returns False at once; HasUserInteruptedCmp has already turned
                    ' cumulation off and set the error.
                    If Me.HasUserInteruptedCmp = True Then Exit Function
                    shtPrcStep = shtPercent
                End If
            End If

            strDefName = rpU.GetChildNdText(objElmDef, "name")

            ' The derived name is used only for the lookup and is not written into the new
            ' definition. If it is still empty, an error with at most 250 characters of the node's
            ' XML is raised. With cumulation the loop goes on, and the definition is marked "new".
            If strDefName = "" Then
                strDefName = Me.mobjSpecFuns.PrepareName(objElmDef, True, False, Me.mblnUseTemporNames, 3)

                If strDefName = "" Then
                    With Me.mobjError
                        .ClassName = "CblvCmpMaster"
                        .Description = rpLang("CblvCmpMaster", 4, 3, 1) _
                            & rpU.SubstrAfterLast(strDefsPath, "/") & ". CODE: " & Left(objElmDef.xml, 250) _
                            & IIf((Len(objElmDef.xml) > 250), "...", "")
                        .Number = 901
                        .ProcedureName = "MarkChangesInSpecificXdsDefinitions"
                        .Reference = strDefsPath
                        MarkChangesInSpecificXdsDefinitions = Me.CheckForStopReason(objElmDef, .Description)
                    End With

                    If MarkChangesInSpecificXdsDefinitions = False Then Exit Function
                End If

            Else
                ' check the NAME
                If Me.mobjSpecFuns.IsNameValid(strDefName, False) = False Then
                    ' In replication an invalid name becomes an error or stop reason. If it is
                    ' absorbed, the invalid name is still used for the lookup.
                    If Me.mblnForReplication Then
                        With Me.mobjError
                            .AdoptContent(Me.mobjSpecFuns.RpError)
                            MarkChangesInSpecificXdsDefinitions = Me.CheckForStopReason(objElmDef, .Description)
                        End With
                        If MarkChangesInSpecificXdsDefinitions = False Then Exit Function
                    Else
                        ' Outside replication the name is converted only for the lookup; the
                        ' document keeps its original text.
                        strDefName = rpU.ConvertToQName(strDefName, , , , , , )
                    End If
                End If

            End If

            ' With no name there is no counterpart to find, so the definition ends up marked
            ' "new".
            If strDefName = "" Then
                ' name not entered - not need the name requires in this case that all the defs are copied
                objLboDefElm = Nothing
            Else
                ' check in original if the def is same in ORIGINAL file
                objLboDefElm = mobjDatOrigXDS.SelectSingleNode(strDefsPath & "[name='" & strDefName & "']")
            End If


            ' if not found
            If objLboDefElm Is Nothing Then
                Me.mobjSpecFuns.SetUpdateAttrib(objElmDef, "new")
            Else
                ' A failed comparison aborts unless errors are cumulated; the update-ref step
                ' below still runs.
                If Not MarkChangesInDefNode(objElmDef, objLboDefElm) Then
                    If Not Me.mblnErrCumulation Then Exit Function
                End If

                ' update-ref is rewritten only when the new definition already carries it, and
                ' then points at the position of the matched original.
                If Not objElmDef.getAttributeNode("update-ref") Is Nothing Then
                    objElmDef.setAttribute("update-ref", rpU.GetElementPosRef(objLboDefElm))
                End If
            End If

        Next

        MarkChangesInSpecificXdsDefinitions = True

    End Function

    ''' <summary>
    ''' Compares the child elements of two paired definitions. If both have the same number of
    ''' children with the same names in the same order, parameters are compared by text here and
    ''' sub-contents are collected into parallel arrays for recursion. Otherwise children are paired
    ''' by name, using a temporary x-lbo-check attribute to claim original children. Parameter
    ''' changes mark the definition "properties", added or removed content marks it "structure", and
    ''' added content is marked "new".
    ''' </summary>
    Private Function MarkChangesInDefNode(ByRef objDefElm As MSXML2.IXMLDOMElement, ByRef objLboDefElm As MSXML2.IXMLDOMElement) As Boolean

        'copmpares the definition properties and the Contents
        Dim objLboContentElm() As MSXML2.IXMLDOMElement = New MSXML2.IXMLDOMElement() {}
        ' Filled in step with objLboContentElm, so the same index pairs a new sub-content with its
        ' original.
        Dim objContElmForDeepComp() As MSXML2.IXMLDOMElement = New MSXML2.IXMLDOMElement() {}
        Dim objContentElm() As MSXML2.IXMLDOMElement = New MSXML2.IXMLDOMElement() {}
        Dim objNodeListLbo As MSXML2.IXMLDOMNodeList
        Dim objNodeListNew As MSXML2.IXMLDOMNodeList
        Dim objContElm As MSXML2.IXMLDOMElement
        Dim objLboElm As MSXML2.IXMLDOMElement
        Dim lngIndex As Long

        MarkChangesInDefNode = False

        ' compare  the CONTENTs
        objNodeListLbo = objLboDefElm.selectNodes("*")
        objNodeListNew = objDefElm.selectNodes("*")

        ' if different list - then first copy the non-changed nodes to the arrayportions until first different element

        lngIndex = 0

        ' Example: original children (name, element, element) and new children (name, element,
        ' area) differ at the third child, so the loop leaves lngIndex at 2 and the name-based
        ' path below runs.
        If objNodeListLbo.length = objNodeListNew.length Then
            For Each objContElm In objNodeListNew
                objLboElm = objNodeListLbo.item(lngIndex)
                If objLboElm.nodeName <> objContElm.nodeName Then
                    ' here the difference begains - and from here on every change is structure
                    Exit For
                Else
                    If InStr(mstrValidParamNames, "|" & objContElm.nodeName & "|", CompareMethod.Text) > 0 Then
                        ' the item is parameter (not sub-content)
                        If objContElm.text <> objLboElm.text Then
                            'set the update parameter of the attribute element
                            Me.mobjSpecFuns.SetUpdateAttrib(objDefElm, "properties")
                            If InStr(mstrDeepChangeProps, "|" & objContElm.nodeName & "|", CompareMethod.Text) > 0 Then
                                objDefElm.setAttribute("deep-chng", "true")
                            End If
                        End If
                    Else
                        Call rpU.AddElementToArray(objLboContentElm, objLboElm)
                        Call rpU.AddElementToArray(objContElmForDeepComp, objContElm)
                    End If
                End If
                lngIndex = lngIndex + 1
            Next
        End If

        ' lngIndex equals both lengths only when the positional loop covered every child with
        ' matching names.
        If (objNodeListLbo.length <> lngIndex) Or (objNodeListNew.length <> lngIndex) Then
            ' the content lists are not identical - at least one element is added

            For Each objContElm In objNodeListNew     ' and modiffied
                ' Takes the first original child with the same tag not yet claimed, so repeated
                ' tags pair in document order: the second new "element" pairs with the second
                ' original "element".
                objLboElm = objLboDefElm.selectSingleNode(objContElm.nodeName & "[not(@x-lbo-check)]")
                If Not objLboElm Is Nothing Then
                    ' element exists - add the proposed Attribute
                    objLboElm.setAttribute("x-lbo-check", "true")    ' temporar

                    ' if elements are contents - compare deep
                    If InStr(mstrValidParamNames, "|" & objContElm.nodeName & "|", CompareMethod.Text) > 0 Then
                        ' the item is parameter (not sub-content)
                        If objContElm.text <> objLboElm.text Then
                            'set the update parameter of the attribute element
                            Me.mobjSpecFuns.SetUpdateAttrib(objDefElm, "properties")
                            If InStr(mstrDeepChangeProps, "|" & objContElm.nodeName & "|", CompareMethod.Text) > 0 Then
                                objDefElm.setAttribute("deep-chng", "true")
                            End If
                        End If
                    Else
                        If Not Me.MarkChangesInContentNode(objContElm, objLboElm) Then
                            If Not Me.mblnErrCumulation Then Exit Function
                        End If
                    End If

                Else
                    ' A parameter present only in the new definition is a property change; a
                    ' content child present only in the new definition makes the definition
                    ' "structure" and the child "new".
                    If InStr(mstrValidParamNames, "|" & objContElm.nodeName & "|", CompareMethod.Text) > 0 Then
                        ' the item is parameter (not sub-content)
                        Me.mobjSpecFuns.SetUpdateAttrib(objDefElm, "properties")
                        If InStr(mstrDeepChangeProps, "|" & objContElm.nodeName & "|", CompareMethod.Text) > 0 Then
                            objDefElm.setAttribute("deep-chng", "true")
                        End If
                    Else
                        ' element do not exists - add element immediately and set the update parameter of the definition element
                        Me.mobjSpecFuns.SetUpdateAttrib(objDefElm, "structure")
                        Me.mobjSpecFuns.SetUpdateAttrib(objContElm, "new")
                    End If
                End If
            Next

            ' Skipped when the definition's update attribute already reads "both".
            If rpU.GetAttribute(objDefElm, "update") <> "both" Then
                ' check if SOURCE XDS has attributes NOT EXISTING in target
                objNodeListLbo = objLboDefElm.selectNodes("*[not(@x-lbo-check)]")  '  elements without the new attribute (obsolette elements)
                ' Original children not claimed above have no counterpart in the new definition.
                For Each objLboElm In objNodeListLbo
                    If InStr(mstrValidParamNames, "|" & objLboElm.nodeName & "|", CompareMethod.Text) > 0 Then
                        ' the item is parameter (not sub-content)
                        'set the update parameter of the attribute element
                        Me.mobjSpecFuns.SetUpdateAttrib(objDefElm, "properties")
                        If InStr(mstrDeepChangeProps, "|" & objLboElm.nodeName & "|", CompareMethod.Text) > 0 Then
                            objDefElm.setAttribute("deep-chng", "true")
                        End If
                    Else
                        ' the element is CONTENT - will be set in the deletion phase as obsolete
                        Me.mobjSpecFuns.SetUpdateAttrib(objDefElm, "structure")
                    End If
                Next
            End If
        Else
            ' check the SUBCONTENT only
            For lngIndex = 0 To UBound(objContElmForDeepComp)
                ' Positional recursion into sub-contents. The arrays start empty, so UBound is -1
                ' and the loop does not run when there were none.
                If Not Me.MarkChangesInContentNode(objContElmForDeepComp(lngIndex), objLboContentElm(lngIndex)) Then
                    If Not Me.mblnErrCumulation Then Exit Function
                End If
            Next
        End If

        MarkChangesInDefNode = True

    End Function

    ''' <summary>
    ''' Recursively compares one new content node with its original. For "element", "area" and
    ''' "text" nodes without a name attribute, a name is derived and written first. Attributes are
    ''' then compared, then children: by position when tags and derived names line up, otherwise by
    ''' scanning for an unclaimed original with the same tag and derived name. Returns True only
    ''' after a full comparison of two existing nodes.
    ''' </summary>
    Private Function MarkChangesInContentNode(ByRef objContentElm As MSXML2.IXMLDOMElement, ByRef objLboContentElm As MSXML2.IXMLDOMElement) As Boolean

        Dim objContListLbo As MSXML2.IXMLDOMNodeList
        Dim objContListNew As MSXML2.IXMLDOMNodeList
        Dim objContElm As MSXML2.IXMLDOMElement
        Dim objLboElm As MSXML2.IXMLDOMElement = Nothing
        Dim objFirstProcStartElm As MSXML2.IXMLDOMNode
        Dim blnElementAdded As Boolean = False
        Dim blnDeepGhg As Boolean = False
        Dim strPrepName As String
        Dim lngIndex As Long

        ' compare  the two contents
        If objContentElm Is Nothing Then
            ' Both missing: returns False and marks nothing.
            If objLboContentElm Is Nothing Then
                ' both are null - something went wrong?!?
            Else
                Me.mobjSpecFuns.SetUpdateAttrib(objContentElm, "structure")
            End If
            Exit Function
        Else
            ' Original counterpart missing: the new node is marked "structure" and the function
            ' returns False.
            If objLboContentElm Is Nothing Then

                Me.mobjSpecFuns.SetUpdateAttrib(objContentElm, "structure")

            Else
                ' compare the attribute lists
                If objContentElm.nodeName = "element" Or objContentElm.nodeName = "area" Or objContentElm.nodeName = "text" Then

                    If objContentElm.getAttributeNode("name") Is Nothing Then
                        strPrepName = Me.mobjSpecFuns.PrepareName(objContentElm, False, False, Me.mblnUseTemporNames, 3)
                        If strPrepName = "" Then
                            Me.mobjError.AdoptContent(Me.mobjSpecFuns.RpError)
                            MarkChangesInContentNode = Me.CheckForStopReason(objContentElm, Me.mobjError.Description)
                            Exit Function
                        Else
                            ' A derived "x_common" is written only with temporary names or in
                            ' replication; any other derived name is always written.
                            If strPrepName <> "x_common" Or Me.mblnUseTemporNames Or Me.mblnForReplication Then
                                ' set the name only if the name is changed
                                Call objContentElm.setAttribute("name", strPrepName)
                            End If
                        End If
                    Else
                        If Me.mblnForReplication Then
                            ' 3.1.2011 - Check if the name of the element / Area in Origin file is OK
                            If Not Me.mobjSpecFuns.IsNameValid(objContentElm.getAttribute("name"), objContentElm.parentNode.nodeName = "content") Then
                                Me.mobjError.AdoptContent(Me.mobjSpecFuns.RpError)
                                MarkChangesInContentNode = Me.CheckForStopReason(objContentElm, Me.mobjError.Description)
                                ' When the error is not absorbed, the error reference is set to
                                ' the element's path in the XDS.
                                If Not MarkChangesInContentNode Then
                                    objFirstProcStartElm = objContentElm
                                    Me.mobjError.Reference = rXdU.GetSegmentWayInXDS(objFirstProcStartElm)
                                End If
                                Exit Function
                            End If
                        End If
                    End If
                    ' The original node gets the same naming treatment, so both sides are compared
                    ' on equal terms.
                    If objLboContentElm.getAttributeNode("name") Is Nothing Then
                        strPrepName = Me.mobjSpecFuns.PrepareName(objLboContentElm, False, False, Me.mblnUseTemporNames, 3)
                        If strPrepName = "" Then
                            Me.mobjError.AdoptContent(Me.mobjSpecFuns.RpError)
                            MarkChangesInContentNode = Me.CheckForStopReason(objContentElm, Me.mobjError.Description)
                            Exit Function
                        Else
                            If strPrepName <> "x_common" Or Me.mblnUseTemporNames Or Me.mblnForReplication Then
                                ' set the name only if the name is changed
                                Call objLboContentElm.setAttribute("name", strPrepName)
                            End If
                        End If
                    End If
                End If

                ' blnDeepGhg is an output of the comparison and adds "deep-chng" only when the
                ' attributes differ.
                If Me.AreTheAttributesIdentical(objContentElm, objLboContentElm, blnDeepGhg) = False Then
                    Me.mobjSpecFuns.SetUpdateAttrib(objContentElm, "properties")
                    If blnDeepGhg Then objContentElm.setAttribute("deep-chng", "true")
                End If

                ' compare  the CONTENT
                objContListLbo = objLboContentElm.selectNodes("*")
                objContListNew = objContentElm.selectNodes("*")

                lngIndex = 0

                If objContListLbo.length = objContListNew.length Then
                    For Each objContElm In objContListNew
                        objLboElm = objContListLbo.item(lngIndex)
                        If objLboElm.nodeName <> objContElm.nodeName Then
                            ' here the difference begains - and from here on every change is structure
                            Exit For
                        ElseIf Me.mobjSpecFuns.PrepareName(objContElm, True, False, False, 3) <> Me.mobjSpecFuns.PrepareName(objLboElm, True, False, False, 3) Then
                            Exit For
                        End If
                        lngIndex = lngIndex + 1
                    Next
                End If

                ' Any mismatch in count, tag or derived name marks this whole content "structure"
                ' before the children are paired.
                If (objContListLbo.length <> lngIndex) Or (objContListNew.length <> lngIndex) Then
                    ' the lists are not identical = something is added, deleted
                    Me.mobjSpecFuns.SetUpdateAttrib(objContentElm, "structure")
                    For Each objContElm In objContListNew               '         and modiffied
                        blnElementAdded = True
                        ' Linear scan for the first unclaimed original child with the same tag and
                        ' derived name; each match is compared recursively and then claimed.
                        For Each objLboElm In objContListLbo        ' or moved as ORDER-POS
                            ' text elements have no NAME and must be identified with LBO-REF
                            If rpU.GetAttribute(objLboElm, "x-lbo-check") <> "true" Then
                                If objLboElm.nodeName = objContElm.nodeName Then
                                    If Me.mobjSpecFuns.PrepareName(objContElm, True, False, False, 3) = Me.mobjSpecFuns.PrepareName(objLboElm, True, False, False, 3) Then
                                        ' existing item - set as validated
                                        If Not Me.MarkChangesInContentNode(objContElm, objLboElm) Then
                                            If Not Me.mblnErrCumulation Then Exit Function
                                        End If
                                        objLboElm.setAttribute("x-lbo-check", "true")   ' set as checked
                                        blnElementAdded = False
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        ' No counterpart found, so the child is new. Unclaimed original children
                        ' are not marked here.
                        If blnElementAdded Then Me.mobjSpecFuns.SetUpdateAttrib(objContElm, "new")
                    Next

                    ' remove the attribute "x-lbo-check" to clear the attributes from temp string
                    For Each objLboElm In objContListLbo
                        ' Removes the temporary claim marker only from children that carry it.
                        If Not IsDBNull(objLboElm.getAttribute("x-lbo-check")) Then objLboElm.removeAttribute("x-lbo-check")
                    Next
                Else
                    ' check the SUBCONTENT only
                    lngIndex = 0
                    ' Counts, tags and derived names all match, so children are paired by position
                    ' and compared recursively.
                    For Each objContElm In objContListNew
                        objLboElm = objContListLbo.item(lngIndex)
                        If Not Me.MarkChangesInContentNode(objContElm, objLboElm) Then
                            If Not Me.mblnErrCumulation Then Exit Function
                        End If
                        lngIndex = lngIndex + 1
                    Next

                End If

                MarkChangesInContentNode = True

            End If

        End If

    End Function

    ''' <summary>
    ''' Returns True when no counted attribute difference exists. Quick path: equal counts and equal
    ''' values for every attribute. Otherwise CheckElemAttListDeeply runs in both directions,
    ''' looking only at schema attribute properties and skipping no-impact ones. Differences in
    ''' other attributes therefore still give True.
    ''' </summary>
    Private Function AreTheAttributesIdentical(ByRef objElm As MSXML2.IXMLDOMElement, ByRef objLboElm As MSXML2.IXMLDOMElement,
                                    ByRef blnDeepGhg As Boolean) As Boolean
        ' checks if the attributes in the element have same value like its other XDS element (original)
        Dim objAttrLbo As MSXML2.IXMLDOMAttribute
        Dim objAttr As MSXML2.IXMLDOMAttribute
        Dim sngAttrCount1 As Single
        Dim sngAttrCount2 As Single
        Dim blnIdentical As Boolean = False
        Dim blnAnyValChange As Boolean = False

        If objLboElm.attributes.length = objElm.attributes.length Then
            blnIdentical = True
            ' blnDeepGhg is reset only on the quick path; otherwise it keeps whatever value the
            ' caller passed in.
            blnDeepGhg = False
            For Each objAttr In objElm.attributes
                objAttrLbo = objLboElm.getAttributeNode(objAttr.nodeName)
                If objAttrLbo Is Nothing Then
                    ' Attribute does not exists
                    blnIdentical = False
                    Exit For
                End If
                If objAttrLbo.value <> objAttr.value Then
                    blnIdentical = False
                    Exit For
                End If
            Next
        End If
        If Not blnIdentical Then
            ' treat each value of the atributes individually - 28.1.05
            Call Me.CheckElemAttListDeeply(objElm, objLboElm, blnDeepGhg, blnAnyValChange)
            If blnDeepGhg = False Or blnAnyValChange = False Then
                ' The reverse pass finds attributes present only on the original; it is skipped
                ' only when both flags are already True.
                Call Me.CheckElemAttListDeeply(objLboElm, objElm, blnDeepGhg, blnAnyValChange)
            End If
        End If
        AreTheAttributesIdentical = ((blnAnyValChange) = False)

    End Function

    ''' <summary>
    ''' Checks each schema attribute property of objElm1 against objElm2. A missing attribute counts
    ''' as a difference unless it is no-impact. A changed value counts as a difference unless it is
    ''' no-impact, but sets the deep flag either way. Both flags are only ever set to True, so the
    ''' two calls in AreTheAttributesIdentical add their results together.
    ''' </summary>
    Private Sub CheckElemAttListDeeply(ByRef objElm1 As MSXML2.IXMLDOMElement, ByRef objElm2 As MSXML2.IXMLDOMElement,
                                    ByRef blnDeepGhg As Boolean, ByRef blnPrpDiff As Boolean)
        Dim objAttrL1 As MSXML2.IXMLDOMAttribute
        Dim objAttrL2 As MSXML2.IXMLDOMAttribute
        Dim objAttr As MSXML2.IXMLDOMAttribute
        Dim sngAttrCount2 As Single

        For Each objAttr In objElm1.attributes
            If InStr(mstrValidPropertieNames, "|" & objAttr.nodeName & "|", CompareMethod.Text) > 0 Then
                objAttrL2 = objElm2.getAttributeNode(objAttr.nodeName)
                If objAttrL2 Is Nothing Then
                    'If No-update-impact flag is declared (like typ, name, index - order-pos attributes)
                    ' they are not a valid reason for property update
                    If InStr(mstrNoImpactPrNames, "|" & objAttr.nodeName & "|", CompareMethod.Text) > 0 Then
                        ' this attribute is declared foir NOT marking changes (typ, name, index)
                    Else
                        ' Attribute does not exists
                        ' If they are not equal mark the flag to be able
                        blnPrpDiff = True
                        If blnPrpDiff Then
                            If InStr(mstrDeepChangeProps, "|" & objAttr.nodeName & "|", CompareMethod.Text) > 0 Then
                                blnDeepGhg = True
                            End If
                        End If
                    End If
                ElseIf objAttr.value <> objAttrL2.value Then
                    ' If they are not equal mark the flag to be able
                    ' to treat each value of the atributes individually for tests - 28.1.05
                    If Not (InStr(mstrNoImpactPrNames, "|" & objAttr.nodeName & "|", CompareMethod.Text) > 0) Then
                        blnPrpDiff = True
                    End If
                    If InStr(mstrDeepChangeProps, "|" & objAttr.nodeName & "|", CompareMethod.Text) > 0 Then
                        blnDeepGhg = True
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Holds the last recorded error; later failures overwrite the same object.
    ''' </summary>
    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property

    ''' <summary>
    ''' Returns True, meaning "continue", only when errors are cumulated and a description exists.
    ''' It then writes the stop reason onto the element and sets mblnAnyHidenError. Otherwise it
    ''' returns False and the caller aborts.
    ''' </summary>
    Private Function CheckForStopReason(ByRef objContentElm As MSXML2.IXMLDOMElement,
                    ByRef strErrorDescription As String) As Boolean

        ' sets the stop reason and returns TRUE if the stopon stop reason is setted
        CheckForStopReason = False

        If mblnErrCumulation = False Then Exit Function

        If strErrorDescription = "" Then Exit Function

        Call rXdU.SetStopReason(objContentElm, strErrorDescription, , , True)

        CheckForStopReason = True
        mblnAnyHidenError = True

    End Function

    ''' <summary>
    ''' Does anything only in replication mode. DoEvents lets a pending stop click be processed. On
    ''' a stop it records an error and turns cumulation off, so every caller up the recursion aborts
    ''' instead of continuing.
    ''' </summary>
    Private Function HasUserInteruptedCmp() As Boolean

        HasUserInteruptedCmp = False
        If Not mblnForReplication Then Exit Function

        Call Application.DoEvents()

        If rpFrmLdr.WizardStopEvent Then
            HasUserInteruptedCmp = True
            Me.mobjError.AdoptContent(bdGenerateError007())
            mblnErrCumulation = False
        End If

    End Function


End Class
