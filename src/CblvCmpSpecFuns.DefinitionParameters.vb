' Keeps the parameter child elements of definition elements in an MSXML document in a fixed order,
' and records changes to them with update marks. SetUpdateAttrib merges a change type into an
' element's update attribute and marks the owning definition with update-ref. SetDefParameter
' updates a named parameter child or inserts a new one at the place given by the rank
' XdsParamPosition assigns to each name. Errors fill the shared mobjError instead of raising, and
' callers read it through RpError. Option Compare Text makes every string comparison here, Select
' Case included, ignore case.
Option Compare Text
Imports Microsoft.VisualBasic
Imports MSXML2

Partial Friend Class CblvCmpSpecFuns


    ''' <summary>
    ''' Merges a change type into the update attribute. The types both and new overwrite it
    ''' outright. Other types combine with the stored value, so stored structure plus incoming
    ''' properties becomes both. Repeating the stored value, or having both or new already stored,
    ''' changes nothing. A Nothing element or an empty type does nothing.
    ''' </summary>
    Public Sub SetUpdateAttrib(ByRef objOnElem As IXMLDOMElement, ByVal strByChangeType As String)

        If objOnElem Is Nothing Then Exit Sub
        If strByChangeType = "" Then Exit Sub

        Select Case strByChangeType
            Case "both", "new"
                objOnElem.setAttribute("update", strByChangeType)
                ' The owning definition gets update-ref on every both or new call, even when the
                ' attribute already held that value.
                rpU.SetAttribute(rXdU.GetOwnerDefNode(objOnElem, False), "update-ref", "", "")
            Case Else
                Select Case rpU.GetAttribute(objOnElem, "update")
                    Case "both", "new"
                        Exit Sub
                    Case "structure"
                        If strByChangeType = "structure" Then
                            Exit Sub
                        End If
                        objOnElem.setAttribute("update", "both")
                    Case "properties"
                        If strByChangeType = "properties" Then
                            Exit Sub
                        End If
                        objOnElem.setAttribute("update", "both")
                    Case Else
                        ' Any other stored value is replaced by the incoming type.
                        objOnElem.setAttribute("update", strByChangeType)
                End Select

                ' Only reached when the merge changed the attribute, so the owning definition is
                ' marked only on a real change. The "both" and "new" path marks it separately.
                rpU.SetAttribute(rXdU.GetOwnerDefNode(objOnElem, False), "update-ref", "", "")

        End Select

    End Sub
    ''' <summary>
    ''' Sets the text of an existing parameter child, or inserts a new one in rank order. It returns
    ''' True only when the parameter already existed; a fresh insert leaves the result False.
    ''' </summary>
    Public Function SetDefParameter(ByRef objDefElem As IXMLDOMElement, ByRef strParamName As String, ByRef strParamValue As String, Optional ByRef blnDoNotReplaceExisting As Boolean = False _
                        , Optional ByRef blnAtTheEndIfMissingDtd As Boolean = False, Optional ByRef objByNode As IXMLDOMElement = Nothing _
                        ) As Boolean
        Dim objNewParamNd As IXMLDOMNode
        Dim lngPropPos As Short
        Dim objParamNodes As IXMLDOMNodeList
        Dim lngIdx As Short

        If objDefElem Is Nothing Then Exit Function
        If strParamName = "" Then Exit Function

        If IsNothing(objByNode) Then objByNode = Nothing

        ' The name is evaluated as an XPath relative to the definition, so a plain name finds an
        ' existing child element of that name and the parameter is never duplicated.
        If Not objDefElem.selectSingleNode(strParamName) Is Nothing Then
            If Not blnDoNotReplaceExisting Then
                rpU.SetChildNdText(objDefElem, strParamName, strParamValue)
            End If
            SetDefParameter = True
            Exit Function
        End If

        lngPropPos = XdsParamPosition(strParamName)

        If lngPropPos = 0 Then
            If blnAtTheEndIfMissingDtd Then
                lngPropPos = 1000
            Else
                ' The description is built from three rpLang text pieces with the element name and
                ' parameter name between them. Callers detect this case through RpError.
                With mobjError
                    .ClassName = "CblvCmpSpecFuns"
                    .Description = rpLang("CblvCmpSpecFuns", 43, 11, 1, False, "", False _
                    ) & objDefElem.nodeName & rpLang("CblvCmpSpecFuns", 43, 11, 2, False, "", False _
                    ) & strParamName & rpLang("CblvCmpSpecFuns", 43, 11, 3, False, "", False _
                    )
                    .Number = 55
                    .ProcedureName = "SetDefParameter"
                    .Reference = rXdU.GetSegmentWayInXDS(objDefElem)
                End With
                Exit Function
            End If
        End If

        ' The current children are collected before the new node exists and are used to find the
        ' insertion point.
        objParamNodes = objDefElem.selectNodes("*")

        If Not objByNode Is Nothing Then
            ' A deep clone, so the copy carries the whole subtree of objByNode.
            objNewParamNd = objByNode.cloneNode(True)
        Else
            objNewParamNd = objDefElem.ownerDocument.createElement(strParamName)
            objNewParamNd.text = strParamValue
        End If

        ' With no children the loop below does not run, so the node is appended here.
        If objParamNodes.length = 0 Then objDefElem.appendChild(objNewParamNd)

        For lngIdx = 0 To objParamNodes.length - 1
            If objParamNodes(lngIdx).nodeType = DOMNodeType.NODE_ELEMENT Then
                ' The node goes before the first child ranked at or after it. For example, descr
                ' (14) among label (1), name (2) and style (49) is inserted before style.
                If lngPropPos <= XdsParamPosition(objParamNodes(lngIdx).nodeName) Then
                    objDefElem.insertBefore(objNewParamNd, objParamNodes(lngIdx))
                    Exit For
                End If
                ' If no child outranks the new node, it goes at the end.
                If lngIdx = objParamNodes.length - 1 Then
                    objDefElem.appendChild(objNewParamNd)
                End If
            End If
        Next

    End Function

    ''' <summary>
    ''' Gives the rank of a node by its name; Nothing gives 0.
    ''' </summary>
    Private Function xdsParamNdPosition(ByRef objPropNd As IXMLDOMNode) As Short

        If objPropNd Is Nothing Then Exit Function

        xdsParamNdPosition = XdsParamPosition(objPropNd.nodeName)

    End Function


    ''' <summary>
    ''' Maps a parameter name to its sort rank, ignoring case. Lower ranks come first among a
    ''' definition's children. Some numbers, such as 15 and 31, belong to no name.
    ''' </summary>
    Public Function XdsParamPosition(ByRef strPropertyName As String) As Short

        Select Case strPropertyName
            Case "label" : Return 1
            Case "name" : Return 2
            Case "short" : Return 3
            Case "admin-filter" : Return 4
            Case "autoidentity" : Return 5
            Case "based-on" : Return 6
            Case "cba" : Return 7
            Case "comment" : Return 8
            Case "character" : Return 9
            Case "concept" : Return 10
            Case "custom-temp" : Return 11
            Case "dad-info" : Return 12
            Case "data" : Return 13
            Case "descr" : Return 14
            Case "form-properties" : Return 16
            Case "form-output-process" : Return 17
            Case "gappy" : Return 18
            Case "gcv" : Return 19
            Case "group" : Return 20

            Case "icon-as-foreign" : Return 21
            Case "icon" : Return 22
            Case "index" : Return 23

            Case "initial" : Return 24
            Case "input" : Return 25
            Case "label-by" : Return 26
            Case "label-conversion" : Return 27
            Case "label-for-table" : Return 28
            Case "label-overload" : Return 29
            Case "lang" : Return 30
            Case "mapp-to-app" : Return 32
            Case "mapp-to-user" : Return 33
            Case "mapp-to" : Return 34
            Case "messenger" : Return 35
            Case "meta-data" : Return 36
            Case "only-for" : Return 37
            Case "open-lock" : Return 38
            Case "place-holder" : Return 39
            Case "print-temps" : Return 40
            Case "pseudo" : Return 41
            Case "quick-offer" : Return 42
            Case "required" : Return 43
            Case "secrecy-lev" : Return 44
            Case "section" : Return 45
            Case "select" : Return 46
            Case "schemas" : Return 47
            Case "style-of-label" : Return 48
            Case "style" : Return 49
            Case "tool-level" : Return 50
            Case "tool-section" : Return 51
            Case "typical" : Return 52
            Case "unique" : Return 53
            Case "unmapped" : Return 54
            Case "users-register" : Return 55
            Case "view-of" : Return 56
            Case "content" : Return 57
            Case "services" : Return 58
            Case "xcommons-index" : Return 59
            Case "xcommons-init" : Return 60
            Case "xml-ns" : Return 61
            Case "always" : Return 62
            Case "when" : Return 63
            Case "otherwise" : Return 64
            ' Names from id onward rank 100 to 107, so they sort after every name ranked 64 or
            ' lower.
            Case "id" : Return 100
            Case "xatt-cmp" : Return 101
            Case "xattr-completed" : Return 102
            Case "xcompleted" : Return 103
            Case "xinserted" : Return 104
            Case "xparam-completed" : Return 105
            Case "xprm-cmp" : Return 106
            Case "xwritten-view-of" : Return 107

            Case Else
                ' Every unlisted name shares rank 1000. A new unlisted name therefore lands before
                ' the first existing one, or at the end.
                Return 1000
        End Select

    End Function


    ''' <summary>
    ''' Returns the object SetDefParameter fills on failure, so callers should read it after a call.
    ''' </summary>
    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property

    Private Sub Class_Initialize_Renamed()
        ' Leaves mstrDeniedSchms as a one-element array, index 0.
        ReDim mstrDeniedSchms(0)

    End Sub
    Public Sub New()
        MyBase.New()
        ' mobjError is created before the init step, so RpError has an object right after
        ' construction.
        mobjError = New CError

        Class_Initialize_Renamed()
    End Sub


End Class
