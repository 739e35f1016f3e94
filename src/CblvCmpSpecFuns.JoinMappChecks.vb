' Validates a join-mapping XML element and rewrites it in place, so that later stages find its
' expressions prepared and its access attributes filled in. The element's parent supplies the
' target application and document, and its grandparent holds the mapp-to-app sibling that supplies
' the source document. Where clauses and node references go through PrepareExpression, and the
' results are written back as attributes. Most failures are recorded in mobjError and the function
' returns False; True is returned only when every step succeeds. Option Compare Text makes every
' string comparison here ignore case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvCmpSpecFuns

    '-----------------------------------------------------------------------------------------------------
    Public Function CheckJoinMappElem(ByRef objJnMappElem As IXMLDOMElement) As Boolean
        ' Any Err.Raise before the secrecy section lands in ErrorHandler, which records error 252
        ' and leaves the Boolean result at its default of False.
        On Error GoTo ErrorHandler

        Dim mToApp As IXMLDOMElement:       Dim mFromApp As IXMLDOMElement
        Dim objExtAppDocDefNode As IXMLDOMElement
        Dim mToAppName As String:           Dim mToDocumentKey As String
        Dim mFromDocumentName As String:    Dim mFromDocumentKey As String
        Dim mstrBuf As String:              Dim mstrCurDocumentName As String
        Dim strParentNodeRef As String:     Dim strMultiNodeRef As String

        ' The element's path is stored first so that any error reported from here on points at
        ' this element; it is cleared only on success.
        mobjError.Reference = rXdU.GetSegmentWayInXDS(objJnMappElem)
        If objJnMappElem Is Nothing Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 21, 5, 1))
        End If
        ' The application comes from the parent node and the purpose from the element itself;
        ' together they pick the matching mapp-to-app entry below.
        mToAppName = rpU.GetAttribute(objJnMappElem.parentNode, "application")
        mToDocumentKey = rpU.GetAttribute(objJnMappElem, "purpose")
        ' The grandparent is the scope for the mapp-to-app lookup and supplies the name child that
        ' is used later as the source document key.
        mToApp = objJnMappElem.parentNode.parentNode
        If mToApp Is Nothing Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 21, 6, 1))
        End If
        ' Both attribute values are placed inside single quotes in the XPath exactly as read, so
        ' the match is on literal text.
        mFromApp = mToApp.selectSingleNode("mapp-to-app[@purpose='" & mToDocumentKey & "' and @application='" & mToAppName & "']")
        If mFromApp Is Nothing Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 21, 7, 1))
        End If
        mFromDocumentName = rpU.GetAttribute(mFromApp, "document")
        objExtAppDocDefNode = GetExternalAppDocDefNode(mToAppName, mFromDocumentName, "", mToApp)
        If objExtAppDocDefNode Is Nothing Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 21, 8, 1) & mFromDocumentName & rpLang("CblvCmpSpecFuns", 21, 8, 2))
        End If
        ' The matching mapp-to-app must carry a non-blank root-area.
        If Trim(rpU.GetAttribute(mFromApp, "root-area")) = "" Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 21, 5, 2))
        End If
        mstrCurDocumentName = Trim(rpU.GetAttribute(objJnMappElem.parentNode, "document"))

        ' An absolute path from the document root is used, and it matches DocumentDef by its name
        ' child, not by an attribute.
        objExtAppDocDefNode = objJnMappElem.selectSingleNode("/XDS/External_Definitions/External_Application[@name='" & mToAppName & "']/DocumentDef[name='" & mstrCurDocumentName & "']")
        If objExtAppDocDefNode Is Nothing Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 21, 9, 1) & mstrCurDocumentName & rpLang("CblvCmpSpecFuns", 21, 9, 2))
        End If
        ' --------------------------------------   SEGMENT HANDLING ---------------------------------------------
        mFromDocumentKey = rpU.GetChildNdText(mToApp, "name")

        'Adatt 20060919
        mstrBuf = Trim(rpU.GetAttribute(objJnMappElem, "join-input-where"))
        ' A blank join-input-where is dropped entirely, but removal is attempted only when the
        ' attribute actually exists.
        If mstrBuf = "" Then
            'Adatt 20060919
            If Not IsDBNull(objJnMappElem.getAttribute("join-input-where")) Then
                objJnMappElem.removeAttribute("join-input-where")
            End If
        ElseIf Left(mstrBuf, 1) <> "~" Then
            'Questa variato 20060105
            mstrBuf = PrepareExpression(mstrBuf, True, True, mFromApp, "join-input-where", mToAppName & ":" & mFromDocumentName, "", mToAppName & ":" & mstrCurDocumentName, "document", False, "", False, "boolean", False, False, False, False, False, False)
            ' Code 1000 from PrepareExpression is turned into the first line of the element's
            ' stop-reason attribute. Appending vbCrLf first guarantees a separator, so a one-line
            ' stop-reason is kept whole. The jump to ErrorHandler then overwrites the number with
            ' 252.
            If mobjError.Number = 1000 Then 'Lo Split non deve scattare con la condizione è valida
                With Err()
                    .Description = rpU.GetAttribute(objJnMappElem, "stop-reason") & vbCrLf
                    .Description = rpU.SubstrBefore(.Description, vbCrLf)
                End With
                GoTo ErrorHandler
            ElseIf mobjError.Number <> 0 Then
                ' Any other preparation error leaves mobjError exactly as PrepareExpression set it
                ' and returns False without going through ErrorHandler.
                On Error GoTo 0
                Exit Function
            Else
                ' The prepared form replaces the raw text, so a later pass sees the leading "~"
                ' and skips recompiling it.
                objJnMappElem.setAttribute("join-input-where", mstrBuf)
                On Error GoTo ErrorHandler
            End If
        End If

        ' Unlike the input clause, the output clause is prepared against the element itself, with
        ' the grandparent's name as the document context.
        mstrBuf = Trim(rpU.GetAttribute(objJnMappElem, "join-output-where"))
        If mstrBuf = "" Then
            'Adatt 20060919
            If Not IsDBNull(objJnMappElem.getAttribute("join-output-where")) Then
                objJnMappElem.removeAttribute("join-output-where")
            End If
        ElseIf Left(mstrBuf, 1) <> "~" Then
            'Questa variato 20060105
            mstrBuf = PrepareExpression(mstrBuf, True, True, objJnMappElem, "join-output-where", "", "", mFromDocumentKey, "document", False, "", False, "boolean", False, False, False, False, False, False)
            If mobjError.Number = 1000 Then 'Lo Split non deve scattare con la condizione è valida
                With Err()
                    .Description = rpU.GetAttribute(objJnMappElem, "stop-reason") & vbCrLf
                    .Description = rpU.SubstrBefore(.Description, vbCrLf)
                End With
                GoTo ErrorHandler
            ElseIf mobjError.Number <> 0 Then
                On Error GoTo 0
                Exit Function
            Else
                objJnMappElem.setAttribute("join-output-where", mstrBuf)
                On Error GoTo ErrorHandler
            End If
        End If

        strMultiNodeRef = Trim(rpU.GetAttribute(objJnMappElem, "multi-node-ref"))
        strParentNodeRef = Trim(rpU.GetAttribute(objJnMappElem, "parent-node-ref"))

        ' A value already starting with "~" is taken as prepared and is not recompiled or
        ' reshaped.
        If strMultiNodeRef <> "" And Left(strMultiNodeRef, 1) <> "~" Then
            strMultiNodeRef = PrepareExpression(strMultiNodeRef, True, False, objJnMappElem, "multi-node-ref", mToAppName & ":" & mstrCurDocumentName, "", mFromDocumentKey, "document", True, "", False, "", False, True, False, False, False, False)
            ' On failure a prefix is added to the description, but the number set by
            ' PrepareExpression is kept.
            If mobjError.Number <> 0 Then
                mobjError.Description = rpLang("CblvCmpSpecFuns", 21, 10, 1) & mobjError.Description
                Exit Function
            End If
            ' A prepared reference must contain exactly two "~" and start "~in", with the second
            ' "~" starting "~aa". For example, "~inX~aaY" splits into "", "inX" and "aaY", giving
            ' a UBound of 2, and InStr(2, ...) finds "~aa" at position 5.
            If UBound(Split(strMultiNodeRef, "~")) <> 2 OrElse Left(strMultiNodeRef, 3) <> "~in" OrElse Mid(strMultiNodeRef, InStr(2, strMultiNodeRef, "~"), 3) <> "~aa" Then
                Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 22, 2, 1) & strMultiNodeRef & rpLang("CblvCmpSpecFuns", 22, 2, 2) & "multi-node-ref" & rpLang("CblvCmpSpecFuns", 22, 2, 3))
            End If
            ' With "~inX~aaY", InStr(3, ...) finds the second "~" at 5, and Mid from 8 gives "Y".
            ' That segment is looked up in the current document's definition, and the type word of
            ' its repetition attribute must be "user".
            If rpU.GetWordValue(rpU.GetAttribute(rXdU.SelectExternalSegment(Mid(strMultiNodeRef, InStr(3, strMultiNodeRef, "~") + 3), GetExternalAppDocDefNode(mToAppName, mstrCurDocumentName, ""), objJnMappElem.parentNode, Nothing), "repetition"), "type") <> "user" Then
                Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 22, 3, 1))
            End If
            rpU.SetFullAttribute(objJnMappElem, "multi-node-ref", strMultiNodeRef, False, False, 0)
        End If

        ' The parent reference is prepared with the current document as both source and target,
        ' and unlike multi-node-ref it has no repetition check.
        If strParentNodeRef <> "" And Left(strParentNodeRef, 1) <> "~" Then
            strParentNodeRef = PrepareExpression(strParentNodeRef, True, False, objJnMappElem, "parent-node-ref", mToAppName & ":" & mstrCurDocumentName, "", mToAppName & ":" & mstrCurDocumentName, "document", True, "", False, "", False, True, False, False, False, False)
            If mobjError.Number <> 0 Then
                mobjError.Description = rpLang("CblvCmpSpecFuns", 21, 10, 1) & mobjError.Description
                Exit Function
            End If
            If UBound(Split(strParentNodeRef, "~")) <> 2 OrElse Left(strParentNodeRef, 3) <> "~in" OrElse Mid(strParentNodeRef, InStr(2, strParentNodeRef, "~"), 3) <> "~aa" Then
                Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 22, 2, 1) & strParentNodeRef & rpLang("CblvCmpSpecFuns", 22, 2, 2) & "parent-node-ref" & rpLang("CblvCmpSpecFuns", 22, 2, 3))
            End If
            rpU.SetFullAttribute(objJnMappElem, "parent-node-ref", strParentNodeRef, False, False, 0)
        End If


        ' A multi-node reference requires a parent reference that equals it or starts with it. For
        ' example, multi "~inA~aaB" accepts parent "~inA~aaB/C", compared without regard to case.
        If strMultiNodeRef <> "" Then
            If strParentNodeRef = "" Then
                Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 22, 9, 1))
            End If
            If Not (strParentNodeRef = strMultiNodeRef Or Left(strParentNodeRef, Len(strMultiNodeRef)) = strMultiNodeRef) Then
                Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 22, 10, 1))
            End If
        End If


        ' ---------------------------------  CHECK SECRECY LEVEL --------------------------------------------------------
        On Error GoTo 0
        ' Error trapping is off from here on, so a raised error goes straight to the caller. The
        ' secrecy level combines the parent's secrecy-lev child, the element's own attribute and
        ' the application default.
        rpU.SetFullAttribute(objJnMappElem, _
                             "secrecy-lev", _
                             CreateStrSecrecyLev( _
                                                 rpU.GetChildNdText(objJnMappElem.parentNode, "secrecy-lev"), _
                                                 rpU.GetAttribute(objJnMappElem, "secrecy-lev"), _
                                                 rpSettings.AppSettings.InitDocumentSecrecyLev, _
                                                 "", _
                                                 "", _
                                                 "" _
                                                  ), _
                             False, False, 0)
        ' This must follow the secrecy-level step, because it reads the secrecy-lev value just
        ' written there.
        rpU.SetFullAttribute(objJnMappElem, _
                   "section", _
                   CreateStrSection( _
                                    rpU.GetChildNdText(objJnMappElem.parentNode, "section"), _
                                    rpU.GetAttribute(objJnMappElem, "section"), _
                                    rpSettings.AppSettings.InitDocumentSection, _
                                    rpU.GetAttribute(objJnMappElem, "secrecy-lev"), _
                                    "", _
                                    "", _
                                    "", _
                                    False, _
                                    "", _
                                    "", _
                                    "", _
                                    "" _
                                    ), _
                   False, False, 0)
        ' The section builders report through mobjError, so the result is checked after both calls
        ' before going on.
        If mobjError.Number <> 0 Then Return False
        ' Release level and release section use only the element's own attributes, with no parent
        ' or default values, and the section again reads the level written just before it.
        rpU.SetFullAttribute(objJnMappElem, "release-level", _
                                          CreateStrSecrecyLev( _
                                                               "", _
                                                               rpU.GetAttribute(objJnMappElem, "release-level"), _
                                                               "", _
                                                               "", _
                                                               "", _
                                                               "" _
                                                               ), _
                                          False, False, 0)
        rpU.SetFullAttribute(objJnMappElem, _
                            "release-section", _
                            CreateStrSection( _
                                             "", _
                                             rpU.GetAttribute(objJnMappElem, "release-section"), _
                                             "", _
                                             rpU.GetAttribute(objJnMappElem, "release-level"), _
                                             "", _
                                             "", _
                                             "", _
                                             False, _
                                             "", _
                                             "", _
                                             "", _
                                             "" _
                                             ), _
                            False, False, 0)
        ' A failure in the release pair stops before the mode is normalized.
        If mobjError.Number <> 0 Then Return False
        rpU.SetFullAttribute(objJnMappElem, "mode", CreateStrMappMode(rpU.GetAttribute(objJnMappElem, "mode"), objJnMappElem), False, False, 0)
        ' ---------------------------------  END CHECK SECRECY LEVEL --------------------------------------------------------

        CheckJoinMappElem = True
        ' The reference is cleared only on success, so after a failure it still identifies this
        ' element.
        mobjError.Reference = ""
        Exit Function

' Raised errors end up here as number 252, with a fixed prefix added to the raised description;
' returning from the function then yields False.
ErrorHandler:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 21, 10, 1) & Err.Description
            .Number = 252
            .ProcedureName = "CheckJoinMappElem"
        End With
        On Error GoTo 0
    End Function

End Class
