Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvCmpSpecFuns

    Private Function GetTakeFromForSource(ByRef objSegmentElm As IXMLDOMElement,
        ByRef strSourceDocument As String,
        ByRef strServiceReference As String,
        Optional ByRef blnReplaceDashes As Boolean = False,
        Optional ByRef blnPsBound As Boolean = False,
        Optional ByRef blnNotCompleted As Boolean = False) As String

        'get take-from for given fl-id (service id) and source
        'used for seg/select/option processinig
        'the procedure gets the take-source attribute of the respective fl element whose name is given in Conditions list together with the value of fl id
        'if the fl element with the required 1) name, 2) fl id and 3) document as source reference does not exist yet, returns empty string
        'Output line has following structure
        'GetTakeFromForSource=strTakeFrom
        'strTakeFrom - either take-from attribute value of the respective fl element
        'or empty string if the respective fl was not found or error appeared

        'get take-source for strDocName and strFlId
        'consider service details
        'define strTakeFrom as take-from for strDocName and strServiceReference (as attribute)
        'if services/@completed=no or "" (that means service id is not assigned to the respective interface of the document) then take-source = ""

        Dim strTakeFrom As String
        Dim objServiceNodes As IXMLDOMNodeList
        Dim objServiceElm As IXMLDOMElement

        ' For pseudo-bound segments the caller's source document is overwritten through ByRef with
        ' the "of" word of the owner's pseudo parameter.
        If blnPsBound Then
            strSourceDocument = Trim(rpU.GetWordValue(rXdU.GetOwnerDefParametr(objSegmentElm.ownerDocument.documentElement, "pseudo", ""), "of", False))
            If strSourceDocument = "" Then GoTo NoElement
        End If

        With objSegmentElm.ownerDocument.documentElement.selectNodes(rXdU.XdsFinalDocRef & "[name='" & strSourceDocument & "']/services" & rXdU.ConvertReferenceToXDSPath(strServiceReference, False, False))
            If .length > 0 Then
                objServiceElm = .item(0)
                ' An uncompleted services element is not reported as an error; only
                ' blnNotCompleted tells the caller why the result is empty.
                If WasSegmentCompleted(objServiceElm, False) = False Then
                    'that means services element should be completed on quavarelR before fl
                    blnNotCompleted = True
                    GetTakeFromForSource = ""
                    Exit Function
                End If

                ' A missing take-from attribute fails the Null-to-String assignment and is
                ' reported through the same handler as a missing services element.
                On Error GoTo WrongCode
                strTakeFrom = objServiceElm.getAttribute("take-from")
                On Error GoTo 0
            Else
                GoTo NoElement
            End If
        End With

        If blnReplaceDashes And strTakeFrom <> "" Then
            'replace by branch names the steps with dashes (temporary procedure)
            On Error GoTo MakeSourceReferenceError
            ' Dashes in take-from are resolved against the xtake-from-way of the services
            ' element's parent.
            GetTakeFromForSource = ReplaceDashesByNamesFromParentSourceWay(strTakeFrom, rpU.GetAttribute(rpU.GetParentElement(objServiceElm), "xtake-from-way"), objSegmentElm.nodeName & " - " & rpU.GetAttribute(objSegmentElm, "name"))
            On Error GoTo 0
        Else
            GetTakeFromForSource = strTakeFrom
        End If

        Exit Function
' Both labels share one handler that fills mobjError (number 46) and returns an empty string;
' callers must check mobjError.Number.
WrongCode:
NoElement:
        On Error GoTo 0
        strTakeFrom = ""
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 41, 11, 1, False, "", False) & objSegmentElm.getAttribute("name") & rpLang("CblvCmpSpecFuns", 41, 11, 2, False, "", False) & rXdU.GetOwnerDefName(objSegmentElm, "") & rpLang("CblvCmpSpecFuns", 41, 11, 3, False, "", False) & vbCrLf & rpLang("CblvCmpSpecFuns", 41, 11, 4, False, "", False) & vbCrLf & objSegmentElm.getAttribute("source") & vbCrLf & rpLang("CblvCmpSpecFuns", 41, 11, 5, False, "", False) & vbCrLf & strSourceDocument & "/" & strServiceReference
            .Number = 46
            .ProcedureName = "GetTakeFromForSource"
        End With
        Exit Function
MakeSourceReferenceError:
        mobjError.SaveErr("GetTakeFromForSource")
    End Function

    Private Function GetTakeFromWayForSourceWay(ByRef objSegmentElm As IXMLDOMElement, ByRef strSourceDocument As String) As String
        'get xtake-from-way for strDocName and source syntax of given segment
        'if services/@completed=no or "" (that means service id is not assigned to the respective interface of the document) then xtake-from-way = ""
        Dim strTakeFrom As String
        Dim objServiceNodes As IXMLDOMNodeList
        Dim objServiceElm As IXMLDOMElement

        ' A missing xref-to-service attribute raises on the Null assignment and is reported as
        ' error 74.
        On Error GoTo NoElement
        With objSegmentElm
            strTakeFrom = .getAttribute("xref-to-service")
        End With
        On Error GoTo 0

        With objSegmentElm.ownerDocument.documentElement.selectNodes(rXdU.XdsFinalDocRef & "[name='" & strSourceDocument & "']/services" & rXdU.ConvertReferenceToXDSPath(strTakeFrom, False, True))
            If .length > 0 Then
                objServiceElm = .item(0)
                ' Unlike GetTakeFromForSource, an uncompleted services element gives an empty
                ' result with no flag and no error.
                If WasSegmentCompleted(objServiceElm, False) = False Then
                    'that means services element should be completed on quavarelR before fl
                    GetTakeFromWayForSourceWay = ""
                    Exit Function
                End If

                On Error GoTo WrongCode
                GetTakeFromWayForSourceWay = objServiceElm.getAttribute("xtake-from-way")
                On Error GoTo 0
            Else
                GoTo NoElement
            End If
        End With
        Exit Function
WrongCode:
NoElement:
        On Error GoTo 0
        strTakeFrom = ""
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 42, 1, 1, False, "", False) & objSegmentElm.getAttribute("name") & rpLang("CblvCmpSpecFuns", 42, 1, 2, False, "", False) & rXdU.GetOwnerDefName(objSegmentElm, "") & rpLang("CblvCmpSpecFuns", 42, 1, 3, False, "", False)
            .Number = 74
            .ProcedureName = "GetTakeFromWayForSourceWay"
        End With
    End Function

    Private Function ConvertLastStepToDash(ByVal strSourceSyntax As String) As String
        'converts lastSTEP to dash (with slash)
        strSourceSyntax = rpU.RemoveAllSpaces(strSourceSyntax)
        If strSourceSyntax = "" Then
            ConvertLastStepToDash = ""
            Exit Function
        End If
        ' A path already ending in "/-" is returned unchanged, so the call can be repeated.
        If Right(strSourceSyntax, 2) = "/-" Then
            ConvertLastStepToDash = strSourceSyntax
            Exit Function
        End If
        Dim strStep As String
        strStep = rXdU.GetLastName(strSourceSyntax)
        ' The last name must be the literal tail of the path; otherwise error 61 is set and an
        ' empty string is returned.
        If Right(strSourceSyntax, Len(strStep)) <> strStep Then
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = "'" & strSourceSyntax & rpLang("CblvCmpSpecFuns", 42, 2, 1, False, "", False)
                .Number = 61
                .ProcedureName = "ConvertLastStepToDash"
            End With
            ConvertLastStepToDash = ""
            Exit Function
        End If
        ' If the last name of /a/b/c is c, this gives /a/b/-.
        ConvertLastStepToDash = Left(strSourceSyntax, Len(strSourceSyntax) - Len(strStep)) & "-"
    End Function

    Public Function GetSegmentSourceWay(ByRef objSegmentNode As IXMLDOMNode,
        Optional ByRef blnPSource As Boolean = False, Optional ByRef strBoundType As String = "") As String
        ' Returns the normalized source way in the form /XDS/file[name='Morph']/content/... etc.
        ' Replaces dashes with the last step from the source of the parent if obSegment is a child of area.
        ' Receives: objSegmentNode (in) - a segment or fl or pseudo or a frame instance as IXMLDOMNode.
        Dim objSegmentElm As IXMLDOMElement = objSegmentNode
        Dim strSourceAttrName As String = IIf(blnPSource, "pseudo-", "") + "source"
        Dim strSource As String = objSegmentElm.getAttribute(strSourceAttrName)
        Dim strXSource As String = objSegmentElm.getAttribute("xwritten-" & IIf(blnPSource, "pseudo-", "") & "source")
        Dim strParentSourceWay As String
        Dim strName As String
        Dim strBaseSource As String
        Dim strXSourceSyntax As String
        Dim strDocument As String
        Dim strSourceKey As String

        ' Only a child of an area inherits the parent way; otherwise "none" is used, which turns
        ' off dash replacement below.
        If objSegmentElm.parentNode.nodeName = "area" Then
            strParentSourceWay = rpU.GetAttribute(objSegmentElm.parentNode,
                                                  IIf(blnPSource = True, "xpsource-way", "xsource-way"))
        Else
            strParentSourceWay = "none"
        End If

        strName = objSegmentElm.getAttribute("name")

        GetSegmentSourceWay = ""

        'split x-source-syntax into base-occurencexsource or depth-ddividor-bbase property (bbase is a becomingg fourth part too)
        ' returns 0-occurence, 1-x-source, 2-bbase source
        Dim arrStrSplittedXSource() As String = SplitSourceSyntax(strXSource, blnPSource)
        ' Any nonzero error number, including one left by an earlier call, ends the function here
        ' with an empty result.
        If mobjError.Number Then Exit Function

        Dim strOccurence As String = arrStrSplittedXSource(0)
        Dim strBaseXSource As String = arrStrSplittedXSource(1)
        Dim strSourceDoc As String

        'split source syntax into base-occurence or depth-ddividor-bbase property
        'return 0-occurence, 1-x-source, 2-bbase source
        strBaseSource = SplitSourceSyntax(strSource, blnPSource)(2)

        'three cases:
        'occurence is own => there is no parent and source = x-source = strBaseSource or for pseudo success is x-source/seq
        'occurence is none => there is no parent and source = x-source = strBaseSource or for pseudo success is x-source/seq ???
        'base is not "" => parent or it can be declared base, may have has either keys or not
        ' let base does not exist if there is occurence "base" in the pseudo-fragment
        ' += "normal"base or count or unput base source by occurence
        'base is "" => parent
        ' normal syntax then if there is no key build source throug parent source 
        ' key syntax - in the following
        'in pseudo: strongly throug methods (''') bound
        ' without method occurence is bound
        ' if occurence  loop = base or "" => strBase = objectname if objectname is parent 
        ' = base if even objectname = pseudo
        If (strOccurence = "own" And Not blnPSource _
            Or strOccurence = "none" And blnPSource) _
             Or strOccurence = "count" Then
            strSourceDoc = "none"
        Else
            ' A bound pseudo source needs strBoundType (error 191). Any base named in the written
            ' source must equal it (error 188).
            If blnPSource = True And strOccurence = "bound" Then
                If strBoundType = "" Then
                    'strBase does not necessary  exist here
                    'here strBaseSource is source way of the parent
                    'BOUND LOOP NOT ENABLED YET FROM SCREEN
                    'WILL BE CONTROLLED BY THE ERROR FOLLOWING
                    mobjError.ClassName = "CblvCmpSpecFuns"
                    mobjError.Description = rpLang("CblvCmpSpecFuns", 42, 3, 1, False, "", False)
                    mobjError.Number = 191
                    mobjError.ProcedureName = "GetSegmentSourceWay"
                    Exit Function
                ElseIf strBaseXSource <> "" And strBaseXSource <> strBoundType Then
                    mobjError.ClassName = "CblvCmpSpecFuns"
                    mobjError.Description = rpLang("CblvCmpSpecFuns", 42, 4, 1, False, "", False)
                    mobjError.Number = 188
                    mobjError.ProcedureName = "GetSegmentSourceWay"
                    Exit Function
                Else
                    strDocument = strBoundType
                End If
            Else
                If strBaseXSource = "" Then
                    'parent source
                    strDocument = rXdU.GetDocumentNameFromXDSPath(strParentSourceWay)
                Else
                    'parent source or based pseudo-fragment
                    strDocument = strBaseXSource
                End If
            End If
            If mobjError.Number Then Exit Function

            strBaseSource = ReplaceDashesByNamesFromParentSourceWay(strBaseSource, strParentSourceWay, objSegmentNode.nodeName)

            'strDocument - base document or pseudo-fragment 
            strSourceDoc = rXdU.XdsFinalDocRef & "[name='" & strDocument & "']/content" & rXdU.ConvertReferenceToXDSPath(strBaseSource, False, False)
        End If
        GetSegmentSourceWay = strSourceDoc

    End Function

    Public Function MakeDashedPath(ByRef strSegmWay As String, ByRef strParentWay As String) As String
        ' Finds the deepest point at wich strPar adds additional information to strChild
        ' Returns the dashed strChild (strChild shortening first steps with dashes)
        ' Returns empty string if there is no any the same step at the beginning of the way
        ' e.g. x_ix1
        '  x     /XDS/file[name='X']/content/v1/../v2/x2/x3
        '  x_ix1 /XDS/file[name='X]/content/v1/../v2/x2
        '  dashed obRef  /-/x3
        Dim strDashedPath As String = ""
        Dim arr1() As String
        Dim arr2() As String
        strDashedPath = ""

        ' An empty segment way returns an empty string.
        If strSegmWay = "" Then
            'error
        ElseIf strParentWay = "" Then
            strDashedPath = rXdU.ConvertXDSPathToReference(strSegmWay)
        Else
            arr1 = Split(strParentWay, "/")
            arr2 = Split(strSegmWay, "/")
            Dim intCap As Short
            Dim blnFoundDiff As Boolean
            ' Both paths start with "/", so index 0 is empty and the walk starts at 1. Equal steps
            ' become "/-" until the first differing step; from there every step is copied as is.
            ' The last segment step is never dashed. Parent /XDS/a/b with segment /XDS/a/c/d gives
            ' /-/-/c/d; a segment equal to the parent keeps only its last name, as in /-/-/b.
            For intCap = 1 To UBound(arr2) '0 or 1 is document method
                ' Removing apostrophes
                arr2(intCap) = rpU.PickUpFromApostrophes(arr2(intCap))
                ' If the first steps already differ, no dash is written and the whole path comes
                ' back with apostrophes stripped, not an empty string.
                If intCap <= UBound(arr1) And intCap < UBound(arr2) And blnFoundDiff = False Then
                    arr1(intCap) = rpU.PickUpFromApostrophes(arr1(intCap))
                    If arr2(intCap) = arr1(intCap) Then
                        strDashedPath = strDashedPath & "/-"
                    Else
                        strDashedPath = strDashedPath & "/" & arr2(intCap)
                        'there is the second difference => all next condition should be skipped
                        blnFoundDiff = True
                    End If
                Else
                    strDashedPath = strDashedPath & "/" & arr2(intCap)
                End If
            Next intCap
        End If
        Return strDashedPath
    End Function

    Public Function ReplaceDashesByNamesFromParentSourceWay(ByRef strSegmentSourceReference As String,
        ByVal strParentSourceWay As String, ByRef strSegmentSpecifForError As String) As String
        'strSegmentSourceReference as xpath of the segment source with dashes instead of the respective parent's segments at the beginning of the path
        'strParentSourceWay as xpath of the full parent source
        Dim strNewSourceRef As String
        Dim arrParentSource() As String
        Dim arrSegmentSource() As String
        Dim int As Short
        Dim int2 As Integer
        Dim strStep As String

        ' A parent way of "none" is what GetSegmentSourceWay passes for a segment outside an area,
        ' so dashes in such a source are returned unreplaced.
        If InStr(1, strSegmentSourceReference, "/-") = 0 Or strParentSourceWay = "" Or strParentSourceWay = "none" Then
            ReplaceDashesByNamesFromParentSourceWay = strSegmentSourceReference
            Exit Function
        End If

        If Left(strParentSourceWay, 5) = "/XDS/" Then
            'get relative way
            If Right(strParentSourceWay, 8) = "/content" Then
                strParentSourceWay = ""
            Else
                strParentSourceWay = "/" & rpU.SubstrAfter(strParentSourceWay, "/content/")
            End If
        End If

        arrParentSource = Split(strParentSourceWay, "/")
        arrSegmentSource = Split(strSegmentSourceReference, "/")

        int = 0
        ' Each "-" takes its name from the parent step at the same index. The first other step
        ' after the leading empty one ends the walk, so later dashes stay as they are. Parent
        ' /XDS/file[name='X']/content/v1/v2 is first cut to /v1/v2, and /-/-/x3 then becomes
        ' /v1/v2/x3 with the names read from v1 and v2.
        For int2 = 0 To UBound(arrSegmentSource)
            strStep = arrSegmentSource(int2)
            If strStep = "" And int = 0 Then
                'do nothing
            ElseIf strStep = "-" Then
                ' More leading dashes than parent steps fail on the array index here and are
                ' reported as error 48.
                On Error GoTo IncorrectAlgoritmAttr
                strStep = rXdU.GetNameFromXDSStep(arrParentSource(int))
                On Error GoTo 0
                If strStep = "" Then GoTo NoDoublePoints
                arrSegmentSource(int) = strStep
            Else
                Exit For
            End If
            int = int + 1
        Next int2
        ReplaceDashesByNamesFromParentSourceWay = Join(arrSegmentSource, "/")
        Exit Function
IncorrectAlgoritmAttr:
        On Error GoTo 0
        ' SaveErr runs first; its class, description, number and procedure are then overwritten
        ' with this method's own values.
        mobjError.SaveErr("ReplaceDashesByNamesFromParentSourceWay")
        mobjError.ClassName = "CblvCmpSpecFuns"
        mobjError.Description = rpLang("CblvCmpSpecFuns", 42, 5, 1, False, "", False) & strSegmentSpecifForError & rpLang("CblvCmpSpecFuns", 42, 5, 2, False, "", False) & strSegmentSourceReference & rpLang("CblvCmpSpecFuns", 42, 5, 3, False, "", False) & vbCrLf & rpLang("CblvCmpSpecFuns", 42, 5, 4, False, "", False)
        mobjError.Number = 48
        mobjError.ProcedureName = "ReplaceDashesByNamesFromParentSourceWay"
        Exit Function
NoDoublePoints:
        On Error GoTo 0
        mobjError.ClassName = "CblvCmpSpecFuns"
        mobjError.Description = rpLang("CblvCmpSpecFuns", 42, 6, 1, False, "", False) & strSegmentSpecifForError & rpLang("CblvCmpSpecFuns", 42, 6, 2, False, "", False)
        mobjError.Number = 49
        mobjError.ProcedureName = "ReplaceDashesByNamesFromParentSourceWay"
        Exit Function
    End Function

    Public Function IsKeyReferenceValid(ByRef strReference As String,
        ByRef objMatchSegmentNode As IXMLDOMNode) As Boolean
        ' Analyzes if strReference contains string 'dkey' or 'skey'
        ' Returns: true = reference contains string 'dkey' or 'skey'; top segment (based on), source or destination virtual element with name 'dkey' or 'skey' exists
        '          false = reference does not contain string 'dkey' or 'skey'; top segment (based on), source or destination virtual element with name 'dkey' or 'skey' does not exist
        ' Receives: objSegmentNode (in) - Segment of key reference to be analyzed
        '            strReference (in) - segment key reference like /d/dkey or /d/s/s/skey
        Dim objSegmentElm As IXMLDOMElement
        Dim strKeyType As String
        Dim objKeysNodes As IXMLDOMNodeList
        Dim objKeyNode As IXMLDOMNode
        Dim strNewReference As String

        IsKeyReferenceValid = False

        strReference = Trim(strReference)
        ' Only references ending in dkey or skey qualify. The last five characters, the separator
        ' and the key name, are cut off to find the owner.
        strKeyType = Right(strReference, 4)
        If strKeyType <> "dkey" And strKeyType <> "skey" Then
            Exit Function
        End If

        'create  key element in xcmp if eky element exists in location of strReference
        If Left(strReference, 1) = "/" Then
            With objMatchSegmentNode
                objKeysNodes = .selectNodes(rXdU.XdsFinalDocRef & "[name='" & rXdU.GetOwnerDefName(objMatchSegmentNode, "") & "']/content" & rXdU.ConvertSimpRefToXDSPath(Left(strReference, Len(strReference) - 5), False))
            End With
        Else
            objKeysNodes = objMatchSegmentNode.selectNodes(rXdU.ConvertReferenceToXDSPath(Left(strReference, Len(strReference) - 5), False, False))
        End If
        If objKeysNodes.length < 1 Then Exit Function
        ' Only the first matching owner gets the key, and the result is True whether the key was
        ' created or already existed.
        AddKeyElement(objKeysNodes(0), strKeyType)
        IsKeyReferenceValid = True

    End Function

    Private Function AddKeyElement(ByRef objKeyOwnerNode As IXMLDOMNode,
        ByRef strKeyType As String) As IXMLDOMElement
        ' Creates key segment or returns existed key segment in the form of virtual element
        ' Returns: virtual element
        ' Receives: objKeyOwnerNode as IMXLDOMNode (in) - the node element where the key element has to be created (or returned)
        '           strKeyType (in) - type of the key: dkey or skey
        ' if key element does not exist
        ' create key element as a copy of the substitutional segment
        If objKeyOwnerNode.selectNodes(strKeyType & " | element[@name='" & strKeyType & "']").length < 1 Then
            ' The new key is appended as the last child of its owner.
            AddKeyElement = objKeyOwnerNode.appendChild(objKeyOwnerNode.ownerDocument.createElement("element"))

            'Adds attributes of a key
            ' If Key  does not depend on any element(not only this has an occurence loop of keyed elements):
            AddKeyElement.setAttribute("label", IIf(strKeyType = "dkey",
                rpLang("CblvCmpSpecFuns", 42, 7, 1, False, "", False),
                rpLang("CblvCmpSpecFuns", 42, 7, 2, False, "", False)))
            AddKeyElement.setAttribute("name", strKeyType)
            AddKeyElement.setAttribute("short", strKeyType)
            AddKeyElement.setAttribute("appear-if", "none")
            AddKeyElement.setAttribute("based-on", "")
            AddKeyElement.setAttribute("concept", rpSettings.AppSettings.InitElemConcept)
            AddKeyElement.setAttribute("descr", "")
            AddKeyElement.setAttribute("data", "type:key")
            AddKeyElement.setAttribute("export-if", "")
            AddKeyElement.setAttribute("input", "")
            AddKeyElement.setAttribute("icon", rpSettings.AppSettings.InitElemIconNum)
            AddKeyElement.setAttribute("index", "false")
            AddKeyElement.setAttribute("initial", "")
            AddKeyElement.setAttribute("dad-info", "")
            AddKeyElement.setAttribute("repetition", "type:none")
            AddKeyElement.setAttribute("required", "false")
            AddKeyElement.setAttribute("secrecy-lev", "0")
            AddKeyElement.setAttribute("section", "")
            AddKeyElement.setAttribute("source", "own::")
            AddKeyElement.setAttribute("source-filter", "")
            AddKeyElement.setAttribute("source-key", "")
            AddKeyElement.setAttribute("source-behaviour", "")
            AddKeyElement.setAttribute("style", "")
            AddKeyElement.setAttribute("style-of-label", "")
            AddKeyElement.setAttribute("xcompleted", "true")
        Else
            AddKeyElement = objKeyOwnerNode.selectSingleNode(strKeyType & " | element[@name='" & strKeyType & "']")
        End If
    End Function

    Private Function GiveSourceAttrRefByParrent(ByRef strParrentReference As String, ByRef strSegmentName As String) As String
        ' Transforms reference to parent' way like ../../v/v2 into sources' way -/-/v/v2/child
        GiveSourceAttrRefByParrent = ""

        Dim arrSourceWay() As String = Split(strParrentReference, "/")
        Dim int As Integer
        Dim strStep As String

        ' Empty, ".", ".." and "*" steps are kept, and every named step becomes "-". With name c,
        ' ../../v/v2 gives ../../-/-/c.
        For int = 0 To UBound(arrSourceWay)  'ver = 0 or 1 - name of document
            strStep = arrSourceWay(int)
            If strStep = "" Then
                GiveSourceAttrRefByParrent = GiveSourceAttrRefByParrent & "/"
            ElseIf strStep = "." Or strStep = ".." Or strStep = "*" Then
                GiveSourceAttrRefByParrent = GiveSourceAttrRefByParrent & strStep & "/"
            Else
                GiveSourceAttrRefByParrent = GiveSourceAttrRefByParrent & "-/"
            End If
        Next int
        GiveSourceAttrRefByParrent = GiveSourceAttrRefByParrent & strSegmentName
    End Function

    Public Function BaseOnElementSelect(ByRef objElementElm As IXMLDOMElement,
    ByRef objBaseSegmentElement As IXMLDOMElement) As Boolean
        ' Takes /select  element from based-on segment
        '           and   inserts it  in the element. That's for radio/dropdown. When the user inputs element from the content tree (pssisble by using "set" function) str he  selects from list of  displayed quavarel components, there is no  fx o be placed in the<select> element.
        ' Receivrs: objElementElm (in) - element where the select is inserted
        '           objBaseSegmentElemet (in) - segment where the copy le is taken
        Dim objSelectNodes As IXMLDOMNodeList
        Dim objSelectElm As IXMLDOMElement
        Dim objBasedOnSelects As IXMLDOMNodeList
        Dim objBasedOnSelectElm As IXMLDOMElement
        Dim objOptionElm As IXMLDOMElement
        Dim objFirstContentOption As IXMLDOMElement

        ' A missing element or base segment counts as success and changes nothing.
        If objElementElm Is Nothing Or objBaseSegmentElement Is Nothing Then
            BaseOnElementSelect = True
            Exit Function
        End If

        ' With two or more base selects only the first one is cloned here, so the element already
        ' has a select when the next check runs and the copy loop below is skipped; with exactly
        ' one base select that loop does the copy.
        If objElementElm.selectNodes("select").length = 0 _
          And objBaseSegmentElement.selectNodes("select").length > 1 Then
            objElementElm.appendChild(objBaseSegmentElement.selectSingleNode("select").cloneNode(True))
        End If

        If objElementElm.selectNodes("select").length = 0 _
            And objBaseSegmentElement.selectNodes("select").length > 0 Then

            objSelectNodes = objBaseSegmentElement.selectNodes("select")
            For Each objSelectElm In objSelectNodes
                'copy based-on segment's select
                objElementElm.appendChild(objSelectElm.cloneNode(True))
            Next objSelectElm

        ElseIf objElementElm.selectNodes("select").length > 0 _
            And objBaseSegmentElement.selectNodes("select").length > 0 _
            And objElementElm.selectSingleNode("select[@merge='true' or @merge='yes']") IsNot Nothing Then

            objBasedOnSelectElm = objElementElm.selectSingleNode("select[@merge='true' or @merge='yes']")
            objBasedOnSelects = objBaseSegmentElement.selectNodes("select/option[@value[.!='']]") 'DURING MERGE BASED-OF SELECT WOULD BECOME LIST 
            objFirstContentOption = objBasedOnSelectElm.selectSingleNode("option[1]")

            ' Only base options with a non-empty value are merged, and a value already present in
            ' any of the element's selects is skipped. New options go before the element's first
            ' own option, keeping base order: own x,y with base a,b,x gives a,b,x,y. With no own
            ' option they are appended.
            For Each objOptionElm In objBasedOnSelects
                ' Apostrophes are removed from the value only inside this query, so the quoted
                ' XPath literal stays well formed.
                If objElementElm.selectSingleNode("select/option[@value='" & objOptionElm.getAttribute("value").replace("'", "") & "']") Is Nothing Then
                    'copy new option element
                    If objFirstContentOption Is Nothing Then
                        objBasedOnSelectElm.appendChild(objOptionElm.cloneNode(True))
                    Else
                        objBasedOnSelectElm.insertBefore(objOptionElm.cloneNode(True), objFirstContentOption)
                    End If
                End If
            Next 'inherited element option elm
        End If

        BaseOnElementSelect = SortChildrenByOrder(objElementElm.selectSingleNode("select"))

    End Function

End Class
