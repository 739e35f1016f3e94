' Wraps a single InterfaceDef element of the merged XDS document and completes it in place.
' SetContent (lookup by name) or SetContentNode (direct) must run first, since they set the flag
' that CompleteInterfaceParams and ClearAllButOneAtributes check. CompleteInterfaceParams fills
' missing child parameters and puts an x_common area at the head of the content. CompleteServices
' copies this interface's service areas and elements into the services of a matching final
' document and gives each copied segment a redirect-ref. IsStructureSameAs recomputes secrecy-lev
' and section, then compares each content area. Failures go into one shared CError that callers
' read through RpError.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class CblvCmpInterfaceDef
	
	''' <summary>
	''' The InterfaceDef element all members read and write; it is Nothing until SetContent succeeds
	''' or SetContentNode is called.
	''' </summary>
	Private mobjInterfElement As MSXML2.IXMLDOMElement
	''' <summary>
	''' Holds the last failure. It is created once in the constructor and is never reset, so a later
	''' Number check also sees errors from earlier calls.
	''' </summary>
	Private mobjError As CError
	''' <summary>
	''' True only after a successful SetContent or a SetContentNode call. SetContent clears it
	''' before its lookup, so a failed lookup leaves the object unset.
	''' </summary>
	Private mblnWasSet As Boolean
	Private mobjSpecFuns As CblvCmpSpecFuns

    ''' <summary>
    ''' Returns False with error 81 if no content was set. Returns True at once when
    ''' xparam-completed is "true", so the defaults are written only once. strByDocName is not read.
    ''' </summary>
    Public Function CompleteInterfaceParams(Optional ByRef strByDocName As String = "") As Boolean
        Dim objNd As MSXML2.IXMLDOMElement

        If Not mblnWasSet Then
            With mobjError
                .ClassName = "CblvCmpInterfaceDef"
                .Description = rpLang("CblvCmpInterfaceDef",1,1,1)     'cblvInterfaceCmp_SetNotCalled
                .Number = 1 + 80
                .ProcedureName = "CompleteInterfaceParams"
                .Reference = rXdU.GetSegmentWayInXDS(mobjInterfElement)
            End With
            CompleteInterfaceParams = False
            Exit Function
        End If
        If LCase(rpU.GetChildNdText(mobjInterfElement,"xparam-completed")) = "true" Then
            CompleteInterfaceParams = True
            Exit Function
        End If

        ' Each ComplParameter call fills a parameter only when its text is empty, so values
        ' already in the definition are kept. For example, label and short both come from the
        ' interface's name.
        Call ComplParameter("label",rpU.GetChildNdText(mobjInterfElement,"name")) 
        Call ComplParameter("short",rXdU.ShortDownText(rpU.GetChildNdText(mobjInterfElement,"name")))
        Call ComplParameter("cba","")

        Call ComplParameter("color",rpSettings.AppSettings.InitDocumentColor)
        Call ComplParameter("concept",rpSettings.AppSettings.InitDocumentConcept)
        Call ComplParameter("descr",rpU.GetChildNdText(mobjInterfElement,"label"))
        Call ComplParameter("cba","")
        Call ComplParameter("export-if","")
        Call ComplParameter("group",rpSettings.AppSettings.InitDocumentGroup)
        Call ComplParameter("icon",rpSettings.AppSettings.InitDocumentIcon)
        Call ComplParameter("secrecy-lev",rpSettings.AppSettings.InitDocumentSecrecyLev)
        Call ComplParameter("section",rpSettings.AppSettings.InitDocumentSection)
        Call ComplParameter("style",rpSettings.AppSettings.InitDocumentStyle)
        Call ComplParameter("style-of-label",rpSettings.AppSettings.InitDocumentStyleOfLabel)
        ' Marks the parameters as done, so the check above skips this block on later calls.
        Call ComplParameter("xparam-completed","true")

        ' Reading Content creates an empty content element if none exists. An area counts as
        ' x_common either by its name or by a take-from of "/x_common".
        If Content.selectNodes("./area[@name='x_common' or @take-from='/x_common']").length = 0 Then

            ' When no node is found, the error from rpCompleting is adopted and the function
            ' returns False. The parameters written above stay in place.
            objNd = rpCompleting.GetAppTypeXCommnNd(mobjInterfElement) 'Gets app type x_commn node.
            If objNd Is Nothing Then
                mobjError.AdoptContent(rpCompleting.RpError)
                GoTo cleanup
            Else
                If IsDBNull(Content.firstChild) Then
                    objNd = Content.appendChild(objNd.cloneNode(True))
                Else
                    ' A clone is inserted ahead of the existing first child, so x_common always
                    ' comes first in content and the application-type node itself is not moved.
                    objNd = Content.insertBefore(objNd.cloneNode(True),Content.firstChild)
                End If
            End If
        End If 'x_common does not exist.

        CompleteInterfaceParams = True
cleanup:

    End Function

    ''' <summary>
    ''' Returns True without change when no final document has a services area named after this
    ''' interface with interface set to true. translate makes the check case-insensitive, so "TRUE"
    ''' and "True" both match.
    ''' </summary>
    Public Function CompleteServices() As Boolean
        Dim objNext As MSXML2.IXMLDOMElement
        Dim objSelRef As MSXML2.IXMLDOMElement   ' selected <?/?/interface-services> reference
        Dim objViewTree As MSXML2.IXMLDOMElement
        Dim objSegmtLst As MSXML2.IXMLDOMNodeList
        Dim objSegNext As MSXML2.IXMLDOMElement
        
        objViewTree = mobjInterfElement.selectSingleNode(rXdU.XdsFinalDocRef & "[services/area[@name='" & Name & "' and translate(@interface,'TRUE','true') = 'true']]")
        If objViewTree Is Nothing Then
            CompleteServices = True
            Exit Function
        End If
        objSelRef = objViewTree.selectSingleNode("services")
        objSegmtLst = mobjInterfElement.selectNodes("services/*[name()='area' or name()='element']")
        ' Each top-level area or element of this interface's services is checked, cloned and
        ' tagged one at a time. The loop stops at the first error and returns False.
        For Each objSegNext In objSegmtLst
            ' Only same-named segments without from-interface count as duplicates. Segments copied
            ' in by an interface carry that attribute and do not block the copy.
            If objSelRef.selectNodes("*[@name='" & _
               rpU.GetAttribute(objSegNext,"name") & "' and not(@from-interface)]").length > 0 Then
                ' Pridavany element duplikuje existujici element vybraneho interface (nema from-interface atribut)
                With mobjError
                    .ClassName = "CblvCmpInterfaceDef"
                    .Description = rpLang("CblvCmpInterfaceDef",1,2,1) & rpU.GetChildNdText(objViewTree,"name") & _
                                   rpLang("CblvCmpInterfaceDef",1,2,2) & rpU.GetAttribute(objSegNext,"name") & _
                                   rpLang("CblvCmpInterfaceDef",1,2,3) & Name & _
                                   rpLang("CblvCmpInterfaceDef",1,2,4)
                    .Number = 1 + 156
                    .ProcedureName = "CompleteServices"
                    .Reference = rXdU.GetSegmentWayInXDS(objSegNext)
                End With
                Exit Function
            End If
            objNext = objSelRef.appendChild(objSegNext.cloneNode(True))
            ' from-interface holds this interface's name, which marks the clone as copied rather
            ' than native to the document.
            objNext.setAttribute("from-interface", Name)

            ' Errors are reported only through mobjError, so its Number is checked after each
            ' segment.
            Call PassIntfSvcSegment(objNext,objSelRef)
            If mobjError.Number <> 0 Then
                Exit Function
            End If
        Next objSegNext
        CompleteServices = True
    End Function

    ''' <summary>
    ''' Gives a segment and all its nested areas and elements a redirect-ref. Recursion is
    ''' depth-first, and a parent's redirect-ref is set before its children are visited, because
    ''' each child builds its path from its parent's value.
    ''' </summary>
    Private Sub PassIntfSvcSegment(ByRef objSegmentElm As MSXML2.IXMLDOMElement, ByRef objSvcRootElm As MSXML2.IXMLDOMElement)
    
        Dim strGlWay As String
        Dim strAddrWay As String
        Dim obNdlist As MSXML2.IXMLDOMNodeList

        Dim objNdSearcch As MSXML2.IXMLDOMElement
        Dim objNd As MSXML2.IXMLDOMElement


        ' If name completion fails, the segment and its children are skipped without an error
        ' being set here.
        If Not mobjSpecFuns.CompleteName(objSegmentElm) Then
            Exit Sub
        End If

        ' Makes 'redirect-ref'.
        strGlWay = rpU.GetAttribute(objSegmentElm,"take-from")
        
        ' Example with interface "Ifc": an area "addr" directly under services gets "/Ifc/addr",
        ' and its child "street" gets "/Ifc/addr/street" from the parent's redirect-ref.
        If strGlWay = "" Then  ' Element is "common" one (inside actual document).
            If objSegmentElm.parentNode.nodeName = "services" Then
                strGlWay = "/" & Name() & "/" & objSegmentElm.getAttribute("name")
            Else
            strGlWay = rpU.GetAttribute(objSegmentElm.parentNode,"redirect-ref") & "/" & objSegmentElm.getAttribute("name")
            End If
        Else ' Element is taken from another document.
            ' Example: take-from "/Other/x" becomes "/Ifc/Other/x". The take-from attribute is
            ' removed so it is not carried over to the copied segment.
            strGlWay = "/" & Name() & strGlWay
            objSegmentElm.removeAttribute("take-from") 
        End If

        ' The path is then passed through ReplaceDashesByNamesFromParentSourceWay along with the
        ' parent's redirect-ref. An empty result counts as failure, just like a set error number.
        strGlWay = mobjSpecFuns.ReplaceDashesByNamesFromParentSourceWay(strGlWay, _
                                rpU.GetAttribute(objSegmentElm.parentNode,"redirect-ref"),rpLang("CblvCmpInterfaceDef",1,3,1) & Name)  'cblvInterfaceCmp_IntServcIntfRefErr
        ' Generates unified information message and error for both wrong-references and cba ones.
        If strGlWay = "" Or mobjSpecFuns.RpError.Number <> 0 Then
            ' The spec-functions error description is put into the message so one message covers
            ' both kinds of failure.
            strAddrWay = mobjSpecFuns.RpError.Description
            With mobjError
                .ClassName = "CblvCmpInterfaceDef"
                .Description = rpLang("CblvCmpInterfaceDef",1,4,1) & Name & strAddrWay & vbCrLf & _
                               rpLang("CblvCmpInterfaceDef",1,4,2) & rXdU.GetSegmentReferenceInDocument(objSegmentElm)
                .Number = 1 + 155
                .ProcedureName = "PassIntfSvcSegment"
                .Reference = rXdU.GetSegmentWayInXDS(objSegmentElm)
            End With
            Exit Sub
        End If

        objSegmentElm.setAttribute("redirect-ref",strGlWay)


        ' Looks inside the target services root for a node already at the computed path.
        objNdSearcch  = objSvcRootElm.selectSingleNode("." & rXdU.ConvertReferenceToXDSPath(strGlWay,False,False))

        If Not objNdSearcch Is Nothing Then        ' If interface-service has already referenced elements (necessary to check, if it has take-from attribute).
            ' If that node has a take-from, it is copied onto the segment.
            If rpU.GetAttribute(objNdSearcch,"take-from") <> "" Then
                ' Change idea...According to new idea, if references has take-from atribute, copy it.
                objSegmentElm.setAttribute("take-from",objNdSearcch.getAttribute("take-from"))
            End If
        End If 'Interface-service has not referenced elements.


        ' Only areas have nested segments, so elements end the recursion.
        If objSegmentElm.nodeName = "area" Then
            obNdlist = objSegmentElm.selectNodes("*[name()='element' or name()='area']")
            For Each objNd In obNdlist
                Call PassIntfSvcSegment(objNd,objSvcRootElm)
            Next objNd
        End If

    End Sub

    ''' <summary>
    ''' Writes the initial value only when the named child's text is empty, so calling it again does
    ''' not overwrite values already set.
    ''' </summary>
    Private Sub ComplParameter(ByRef strParamName As String, _
                               ByRef strInitialValue As String)
        If rpU.GetChildNdText(mobjInterfElement, strParamName) = "" Then
            Call mobjSpecFuns.SetDefParameter(mobjInterfElement,strParamName, strInitialValue, False, True, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Returns False and adopts the error at the first failure.
    ''' </summary>
    Public Function IsStructureSameAs(ByRef objServiceRootNode As MSXML2.IXMLDOMNode, ByRef strDocName As String) As Boolean
        Dim strAttrValue As String

        Dim objNd As MSXML2.IXMLDOMElement
        Dim objNodesLst As MSXML2.IXMLDOMNodeList
        Dim objNdNext As MSXML2.IXMLDOMNode

        Dim objSecrecLev As MSXML2.IXMLDOMElement
        Dim strSecLevContent As String


        objSecrecLev = mobjInterfElement.selectSingleNode("secrecy-lev")
        if not objSecrecLev is nothing then
            strSecLevContent = objSecrecLev.text
        end if


        ' secrecy-lev merges three inputs: the value two levels above the service root, this
        ' interface's own value and the application default. The result replaces the interface's
        ' text.
        objNdNext = mobjInterfElement.selectSingleNode("secrecy-lev")
        strAttrValue = mobjSpecFuns.CreateStrSecrecyLev( _
            rpU.GetChildNdText(objServiceRootNode,"../../secrecy-lev"), _
            rpU.GetChildNdText(mobjInterfElement,"secrecy-lev"),rpSettings.AppSettings.InitDocumentSecrecyLev, "", "", "")

        objNdNext.text = strAttrValue

        objNd = mobjInterfElement.selectSingleNode("section")
        ' Section is computed after secrecy-lev is written, so it uses the updated secrecy-lev
        ' text.
        strAttrValue = mobjSpecFuns.CreateStrSection(objServiceRootNode.selectSingleNode("../../section").text,mobjInterfElement.selectSingleNode("section").text, _
                        rpSettings.AppSettings.InitDocumentSection, mobjInterfElement.selectSingleNode("secrecy-lev").text, "","","", True, "", "", "", "")

        objNd.text = strAttrValue


        ' One check covers both spec-function calls above. The written secrecy-lev and section
        ' texts are not rolled back on error.
        If mobjSpecFuns.RpError.Number <> 0 Then
            mobjError.AdoptContent(mobjSpecFuns.RpError)
            IsStructureSameAs = False
            Exit Function
        End If

        objNodesLst = Content.selectNodes("area")
        ' One CblvCmpInterfaceChild is reused for every top-level content area. SetEl rebinds it
        ' before each comparison.
        With New CblvCmpInterfaceChild
            For Each objNd In objNodesLst
                .SetEl(objNd)
                If Not .IsSameAs(objServiceRootNode,strDocName) Then
                    mobjError.AdoptContent(.RpError)
                    IsStructureSameAs = False
                    Exit Function
                End If
            Next objNd
        End With

        IsStructureSameAs = True

    End Function

    ''' <summary>
    ''' Binds the object to a given node without checking its name or that it is unique.
    ''' </summary>
    Public Sub SetContentNode(ByRef objInterfaceNode As MSXML2.IXMLDOMNode)
        mobjInterfElement = objInterfaceNode
        mblnWasSet = True
    End Sub

    ''' <summary>
    ''' Removes the listed attributes from every descendant of content, then writes xattr-cleared to
    ''' the interface so later calls do nothing. Returns without action if no content was set.
    ''' </summary>
    Public Sub ClearAllButOneAtributes()

        If Not mblnWasSet Then
            Exit Sub
        End If

        If LCase(rpU.GetChildNdText(mobjInterfElement, "xattr-cleared"))  = "true" Then
            Exit Sub
        End If

        Call ClearOneAttribute("appear-if")
        Call ClearOneAttribute("color")
        Call ClearOneAttribute("concept")
        Call ClearOneAttribute("based-on")
        Call ClearOneAttribute("descr")
        Call ClearOneAttribute("edit-if")
        Call ClearOneAttribute("export-if")
        Call ClearOneAttribute("index")
        Call ClearOneAttribute("messenger")
        Call ClearOneAttribute("inherit-structure")
        Call ClearOneAttribute("initial")
        Call ClearOneAttribute("lexicon")
        Call ClearOneAttribute("dad-info")
        Call ClearOneAttribute("order")
        Call ClearOneAttribute("required")
        Call ClearOneAttribute("short")
        Call ClearOneAttribute("source-filter")
        Call ClearOneAttribute("source-behaviour")
        Call ClearOneAttribute("source-key")
        Call ClearOneAttribute("style")
        Call ClearOneAttribute("style-of-label")
        Call ClearOneAttribute("disclonable")
        Call ClearOneAttribute("take-from")
        Call ClearOneAttribute("unique")

        Call ComplParameter("xattr-cleared","true")


    End Sub

    Private Sub ClearOneAttribute(ByRef strAttributeName As String)
        Dim objNdList As MSXML2.IXMLDOMNodeList
        Dim objNd As MSXML2.IXMLDOMElement
        objNdList = Content.selectNodes(".//*[@" & strAttributeName & "]")
        For Each objNd In objNdList
            objNd.removeAttribute(strAttributeName)
        Next objNd
    End Sub

    ''' <summary>
    ''' The name is validated before it is placed inside the XPath predicate.
    ''' </summary>
    Public Function SetContent(ByRef strInerfName As String, ByRef blnGenerateError As Boolean) As Boolean
        Dim objNodesLst As MSXML2.IXMLDOMNodeList


        mblnWasSet = False
        SetContent = False

        If mobjSpecFuns.IsNameValid(strInerfName,False) = False  Then ' Invalid  name => do not accept it as valid content name.
            mobjError.AdoptContent(mobjSpecFuns.RpError)
            Exit Function
        End If

        objNodesLst = rpCompleting.MergeXDS.DOM.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name='" & strInerfName & "']")
        ' Exactly one match is accepted. Zero or several matches return False, and an error (84 or
        ' 85) is recorded only when blnGenerateError is True.
        Select Case objNodesLst.length
            Case Is < 1
                If blnGenerateError Then
                    With mobjError
                        .ClassName = "CblvCmpInterfaceDef"
                        .Description = rpLang("CblvCmpInterfaceDef",1,5,1) & strInerfName & rpLang("CblvCmpInterfaceDef",1,5,2)     'cblvInterfaceCmp_IntfDefNotExists1'cblvInterfaceCmp_IntfDefNotExists2
                        .Number = 1 + 83
                        .ProcedureName = "SetContent"
                        .Reference = "/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name='" & strInerfName & "']"
                    End With
                End If
            Case Is > 1
                If blnGenerateError Then
                    With mobjError
                        .ClassName = "CblvCmpInterfaceDef"
                        .Description = rpLang("CblvCmpInterfaceDef",1,6,1) & strInerfName & rpLang("CblvCmpInterfaceDef",1,6,2)     'cblvInterfaceCmp_IntfDefExists1'cblvInterfaceCmp_IntfDefExists2
                        .Number = 1 + 84
                        .ProcedureName = "SetContent"
                        .Reference = "/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name='" & strInerfName & "']"
                    End With
                End If
            Case Else
                mobjInterfElement = objNodesLst.item(0)
                mblnWasSet = True
                SetContent = True
        End Select

    End Function

    ''' <summary>
    ''' Reports False when nothing is set. Unlike Content, it never creates the element.
    ''' </summary>
    Public ReadOnly Property HasContentTag() As Boolean
        Get
            If mblnWasSet Then
                If mobjInterfElement.selectNodes("content").length > 0 Then
                    HasContentTag = True
                Else
                    HasContentTag = False
                End If
            Else
                HasContentTag = False
            End If
        End Get
    End Property

    ''' <summary>
    ''' Reads the name child every time it is used. There is no check of whether content was set.
    ''' </summary>
    Public ReadOnly Property Name() As String
        Get
            Name = rpU.GetChildNdText(mobjInterfElement,"name")
        End Get
    End Property

    ''' <summary>
    ''' Reading this property has a side effect: when content is missing, an empty content element
    ''' is appended.
    ''' </summary>
    Public ReadOnly Property Content() As MSXML2.IXMLDOMElement
        Get
            Dim objNewNd As MSXML2.IXMLDOMElement
            objNewNd = mobjInterfElement.selectSingleNode("content")
            If objNewNd Is Nothing Then
                objNewNd = mobjInterfElement.appendChild(mobjInterfElement.ownerDocument.createElement("content"))
            End If
            Content = objNewNd
        End Get
    End Property

    Public ReadOnly Property CBA() As MSXML2.IXMLDOMElement
        Get
            CBA = mobjInterfElement.selectSingleNode("cba")
        End Get
    End Property

    Public ReadOnly Property RpError() As CError
        Get
           RpError = mobjError 
        End Get
    End Property

    ''' <summary>
    ''' Adds a content element only when none exists, so repeated calls never create a second one.
    ''' </summary>
    Public Sub AddContentTag()
        if HasContentTag Then
            Exit Sub
        end if
        dim objNd as MSXML2.IXMLDOMNode = mobjInterfElement.ownerDocument.createElement("content")
        mobjInterfElement.appendChild(objNd)
    End Sub


    Private Sub Class_Initialize_Renamed()
        mobjSpecFuns = rpCompleting.SpecFuns
    End Sub

    ''' <summary>
    ''' mobjError exists before the spec functions are fetched, so every path that records an error
    ''' has it ready.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mobjError = New CError
        Class_Initialize_Renamed()
    End Sub
End Class
