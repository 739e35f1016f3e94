' Finds the document segment that a definition's child element points to through its optional
' "match" and "interface" attributes. GetMatchSegment reads those attributes through GetAttribute,
' which turns missing values into empty strings. It then returns either the grandparent's content
' node or the first node an XPath selects under the final document reference for the grandparent's
' name. Failures never throw: they fill the shared mobjError and return Nothing, so callers must
' check both. Option Compare Text makes string comparisons here, such as nodeName = "action",
' ignore case.
Option Compare Text
Option Strict Off
Imports VB = Microsoft.VisualBasic
Imports MSXML2

#Disable Warning IDE1006 ' Naming Styles

Partial Friend Class CblvCmpDocumentDefs

    ''' <summary>
    ''' The element must sit two levels below a node that has "content" and "name" children, because
    ''' both lookups start from "../..".
    ''' </summary>
    Private Function GetMatchSegment(ByRef objCBAChildElement As IXMLDOMElement) As IXMLDOMElement
        Dim returnvalue As IXMLDOMElement = Nothing
        With objCBAChildElement

            Dim strInterface As String

            Dim intAttrCount As Integer
            Dim intProp As Integer
            Dim strPath As String
            Dim strMatch As String
            Dim objMatchNode As IXMLDOMNode
            Dim objMatchNodes As IXMLDOMNodeList
            Dim strDocName As String
            Dim blnIsAction As Boolean


            strInterface = GetAttribute(objCBAChildElement, "interface")
            strMatch = VB.Trim(GetAttribute(objCBAChildElement, "match"))

            ' A blank or whitespace-only match means the whole content of the grandparent, with no
            ' document lookup and no error.
            If strMatch = "" Then
                returnvalue = objCBAChildElement.selectSingleNode("../../content")
            Else

                ' The grandparent's name picks which final document is searched, so that "name"
                ' child must exist.
                strDocName = objCBAChildElement.selectSingleNode("../../name").text
                'UPGRADE_WARNING: Couldn't resolve default property of object objCBAChildElement.nodeName. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
                blnIsAction = VB.IIf(objCBAChildElement.nodeName = "action", True, False)
                ' Only absolute references are accepted. For example, "a/b" records error 98 and
                ' the function returns Nothing, while "/a/b" goes on to the lookup.
                If (VB.Left(strMatch, 1) <> "/") And (strMatch <> "") Then
                    With mobjError
                        .ClassName = "CblvCmpDocumentDefs"
                        ' The message joins localized fragments one to seven. It names the action,
                        ' or the document when there is no interface, and quotes the rejected
                        ' match text.
                        .Description = rpLang("CblvCmpDocumentDefs", 8, 3, 1, False, "", False) & VB.IIf(blnIsAction, rpLang("CblvCmpDocumentDefs", 8, 3, 2, False, "", False) & objCBAChildElement.getAttribute("name") & "' ", rpLang("CblvCmpDocumentDefs", 8, 3, 3, False, "", False)) & VB.IIf(strInterface = "", rpLang("CblvCmpDocumentDefs", 8, 3, 4, False, "", False) & strDocName & "' ", rpLang("CblvCmpDocumentDefs", 8, 3, 5, False, "", False) & strInterface & "' ") & rpLang("CblvCmpDocumentDefs", 8, 3, 6, False, "", False) & strMatch & rpLang("CblvCmpDocumentDefs", 8, 3, 7, False, "", False)
                        .Number = 98
                        .ProcedureName = "GetMatchSegment"
                    End With
                Else
                    ' Without an interface, the match is resolved inside the document's content as
                    ' a simple reference. With one, it is resolved under the services area whose
                    ' name attribute equals the interface, using the full reference conversion.
                    If strInterface = "" Then
                        If strMatch = "" Then
                            objMatchNodes = objCBAChildElement.selectNodes(rXdU.XdsFinalDocRef & "[name='" & strDocName & "']/content/area[2]")
                        Else
                            objMatchNodes = objCBAChildElement.selectNodes(rXdU.XdsFinalDocRef & "[name='" & strDocName & "']/content" & rXdU.ConvertSimpRefToXDSPath(strMatch, False))
                        End If
                    Else
                        If strMatch = "" Then
                            objMatchNodes = objCBAChildElement.selectNodes(rXdU.XdsFinalDocRef & "[name='" & strDocName & "']/services/area[@name='" & strInterface & "']/area")
                        Else
                            objMatchNodes = objCBAChildElement.selectNodes(rXdU.XdsFinalDocRef & "[name='" & strDocName & "']/services/area[@name='" & strInterface & "']" & rXdU.ConvertReferenceToXDSPath(strMatch, False, False))
                        End If
                    End If

                    ' An empty node list means the reference names nothing in that document, which
                    ' is recorded as error 99.
                    If objMatchNodes.length < 1 Then
                        With mobjError
                            .ClassName = "CblvCmpDocumentDefs"
                            .Description = rpLang("CblvCmpDocumentDefs", 8, 4, 1, False, "", False) & VB.IIf(blnIsAction, rpLang("CblvCmpDocumentDefs", 8, 4, 2, False, "", False) & objCBAChildElement.getAttribute("name") & "' ", rpLang("CblvCmpDocumentDefs", 8, 4, 3, False, "", False)) & VB.IIf(strInterface = "", rpLang("CblvCmpDocumentDefs", 8, 4, 4, False, "", False) & strDocName & "' ", rpLang("CblvCmpDocumentDefs", 8, 4, 5, False, "", False) & strInterface & "' ") & rpLang("CblvCmpDocumentDefs", 8, 4, 6, False, "", False) & strMatch & rpLang("CblvCmpDocumentDefs", 8, 4, 7, False, "", False)
                            .Number = 99
                            .ProcedureName = "GetMatchSegment"
                        End With
                    Else
                        ' Only the first node in document order is used, so any further matches
                        ' are ignored.
                        objMatchNode = objMatchNodes.item(0)
                        ' Only area or element nodes count as segments. Any other kind of node,
                        ' such as an attribute, is recorded as error 109.
                        If (objMatchNode.nodeName <> "area") And (objMatchNode.nodeName <> "element") Then
                            With mobjError
                                .ClassName = "CblvCmpDocumentDefs"
                                .Description = rpLang("CblvCmpDocumentDefs", 8, 5, 1, False, "", False) & VB.IIf(blnIsAction, rpLang("CblvCmpDocumentDefs", 8, 5, 2, False, "", False) & objCBAChildElement.getAttribute("name") & "' ", rpLang("CblvCmpDocumentDefs", 8, 5, 3, False, "", False)) & VB.IIf(strInterface = "", rpLang("CblvCmpDocumentDefs", 8, 5, 4, False, "", False) & strDocName & "' ", rpLang("CblvCmpDocumentDefs", 8, 5, 5, False, "", False) & strInterface & "' ") & rpLang("CblvCmpDocumentDefs", 8, 5, 6, False, "", False) & strMatch & rpLang("CblvCmpDocumentDefs", 8, 5, 7, False, "", False)
                                .Number = 109
                                .ProcedureName = "GetMatchSegment"
                            End With
                        Else
                            returnvalue = objMatchNode
                        End If
                    End If
                End If
            End If
        End With

        ' On every error path returnvalue keeps its Nothing, so the caller receives Nothing.
        GetMatchSegment = returnvalue
    End Function

    ''' <summary>
    ''' Returns an empty string when the element is Nothing or the attribute is absent, since a
    ''' missing attribute comes back as a DBNull value.
    ''' </summary>
    Private Function GetAttribute(ByRef objSegmentElement As IXMLDOMElement, ByRef strAttrName As String) As String
        Dim returnvalue As String = ""
        Dim objElemAttrNode As IXMLDOMNode
        'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        If objSegmentElement Is Nothing Then

        'UPGRADE_WARNING: Use of Null/IsNull() detected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="2EED02CB-5C0E-4DC1-AE94-4FAA3A30F51A"'
        ElseIf IsDBNull(objSegmentElement.getAttribute(strAttrName)) Then
            returnvalue = ""
        Else
            ' Option Strict Off lets the Object returned by getAttribute convert to String
            ' implicitly.
            returnvalue = objSegmentElement.getAttribute(strAttrName)
        End If

        GetAttribute = returnvalue
    End Function


End Class
