' Turns mapping attribute values read from MSXML elements into normalized strings: required,
' unique and disclonable flags, input-on and output-on conditions, parameter lists and access-mode
' lists. Option Compare Text makes the plain string comparisons, Select Case labels and default
' InStr searches case-insensitive, so "TRUE" and "true" are treated alike. Expression-bearing
' attributes go through PrepareExpression, and its failure is detected through the shared
' mobjError object rather than by an exception. Values that already start with "~" ("~~" for
' parameters) count as processed and are returned unchanged. Error handlers fill mobjError with
' class, procedure, number and the segment path, and return without re-raising.
Option Compare Text

Partial Class CblvCmpSpecFuns
    ''' <summary>
    ''' Precedence is parent "true", then source "true" with mechanism "foreign", then view-source
    ''' "true", then the segment value. For example, parent "false", source "", view-source "" and
    ''' segment " Yes " give "true" after Trim and LCase. The same segment with view-source "false"
    ''' gives "mark".
    ''' </summary>
    Function CreateStrRequired(ByRef strParentsAttribute As String _
            , ByRef strSegmentAttribute As String _
            , Optional ByRef strSourceAttribute As String = "" _
            , Optional ByRef strViewSourceAttrib As String = "" _
            , Optional ByRef strSourceMechanism As String = "") As String
        ' The parameter is ByRef, so a caller's empty variable is rewritten to "false".
        If strSourceAttribute = "" Then strSourceAttribute = "false"
        If strParentsAttribute = "true" Then
            CreateStrRequired = "true"
        ElseIf strSourceAttribute = "true" And strSourceMechanism = "foreign" Then
            CreateStrRequired = "source"
        ElseIf strViewSourceAttrib = "true" Then
            CreateStrRequired = "true"
        Else
            Select Case Trim(LCase(strSegmentAttribute))
                Case "true", "yes"
                    ' Here view-source is not "true", because that case was taken above. Any other
                    ' non-empty value downgrades a "true" or "yes" segment to "mark".
                    If strViewSourceAttrib <> "" Then
                        CreateStrRequired = "mark"
                    Else
                        CreateStrRequired = "true"
                    End If
                Case "mark"
                    CreateStrRequired = "mark"
                Case Else
                    CreateStrRequired = "false"
            End Select
        End If
    End Function

    ''' <summary>
    ''' A parent "true" wins. Otherwise only a segment of "true" or "yes" gives "true"; empty or any
    ''' other text gives "false". A "yes" segment is rewritten to "true" in the caller's variable
    ''' because it is passed ByRef.
    ''' </summary>
    Function CreateStrUnique(ByRef strParentsAttribute As String, ByRef strSegmentAttribute As String) As String
        If LCase(strSegmentAttribute) = "yes" Then strSegmentAttribute = "true"
        If LCase(strParentsAttribute) = "true" Then
            CreateStrUnique = "true"
        ElseIf strSegmentAttribute = "" Then
            CreateStrUnique = "false"
        ElseIf LCase(strSegmentAttribute) = "true" Then
            CreateStrUnique = "true"
        Else
            CreateStrUnique = "false"
        End If
    End Function

    ''' <summary>
    ''' Same normalization as the segment branch of CreateStrUnique: "yes" becomes "true" in the
    ''' caller's variable, and only "true" or "yes" yields "true".
    ''' </summary>
    Function CreateStrDisclonable(ByRef strSegmentAttribute As String) As String
        If LCase(strSegmentAttribute) = "yes" Then strSegmentAttribute = "true"
        If strSegmentAttribute = "" Then
            CreateStrDisclonable = "false"
        ElseIf LCase(strSegmentAttribute) = "true" Then
            CreateStrDisclonable = "true"
        Else
            CreateStrDisclonable = "false"
        End If
    End Function

    ''' <summary>
    ''' Returns "" when input-on is absent or blank, and the raw value when it starts with "~".
    ''' Otherwise the value is prepared as a "bool" expression in the context of the parent node,
    ''' with the application:document pair of objMppToAppElm as its source.
    ''' </summary>
    Function CreateStrInputOn(ByRef objMappToElem As MSXML2.IXMLDOMElement _
            , ByRef objMppToAppElm As MSXML2.IXMLDOMElement) As String
        CreateStrInputOn = ""
        Dim strInput As String = ""
        Dim strApplication As String
        Dim strDocument As String
        Dim strAppDocument As String
        Dim strTmpApp As String
        Dim strOwnerDefName As String

        strTmpApp = Trim(rpU.GetAttribute(objMappToElem, "input-on"))
        If strTmpApp = "" Then Exit Function
        If Left(strTmpApp, 1) = "~" Then
            CreateStrInputOn = strTmpApp
            Exit Function
        End If

        ' From here, errors raised by the node-kind check or by PrepareExpression jump to
        ' ErrHandler.
        On Error GoTo ErrHandler
        Select Case objMappToElem.nodeName
            Case "mapp-to"
                strInput = rpU.SubstrAfter(rpU.SubstrAfter(objMappToElem.getAttribute("ref"), ":"), ":")
            Case "mapp-to-app", "unmapped"
            Case "join-mapp"
            Case Else
                ' Only mapp-to, mapp-to-app, unmapped and join-mapp elements may carry input-on.
                ' Any other element raises, with the segment path appended to the message.
                Err.Raise(
                    1, "", rpLang("CblvCmpSpecFuns", 18, 2, 1, False, "", False) &
                                                rXdU.GetSegmentWayInXDS(objMappToElem) & ".")
        End Select

        strApplication = objMppToAppElm.getAttribute("application")
        strDocument = objMppToAppElm.getAttribute("document")
        strOwnerDefName = rXdU.GetOwnerDefName(objMppToAppElm, "")
        strAppDocument = strOwnerDefName
        CreateStrInputOn = PrepareExpression(strTmpApp _
                        , True, True _
                        , objMappToElem.parentNode _
                        , objMappToElem.nodeName & "/input-on" _
                        , strApplication & ":" & strDocument _
                        , "" _
                        , strAppDocument _
                        , strInput _
                        , False _
                        , "" _
                        , False _
                        , "bool", False, False, False, False, False, False _
                        , "", False)
        On Error GoTo 0

        ' A nonzero mobjError.Number after PrepareExpression makes the untouched attribute text
        ' the result.
        If mobjError.Number <> 0 Then 'Unknown Error
            CreateStrInputOn = strTmpApp 'just put the original value there
            Exit Function
        End If
        'allow But verify that number of instances of ~in = number of ~a
        On Error GoTo ErrHandler
        ' The prepared expression must contain as many "~in" occurrences as "~a" occurrences, or
        ' the call raises.
        If rpU.CountStringInstances(CreateStrInputOn, "~in") <> rpU.CountStringInstances(CreateStrInputOn, "~a") Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 18, 3, 1, False, "", False))
        End If
        On Error GoTo 0
        Exit Function

' Records error 246 with a localized prefix before the original description. The function returns
' whatever CreateStrInputOn held when the error occurred: "" before PrepareExpression ran, or the
' prepared text if the count check raised.
ErrHandler:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 18, 4, 1, False, "", False) & Err.Description
            .Number = 246
            .ProcedureName = "CreateStrInputOn"
            .Reference = rXdU.GetSegmentWayInXDS(objMappToElem)
        End With
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Works like CreateStrInputOn, but with no source document, "document" as the input name and
    ''' the first PrepareExpression flag False. There is no On Error here, so raised errors reach
    ''' the caller.
    ''' </summary>
    Function CreateStrOutputOn(ByRef objMappToElem As MSXML2.IXMLDOMElement) As String
        CreateStrOutputOn = ""
        Dim strTmpApp As String
        Dim strOwnerDefName As String

        strTmpApp = Trim(rpU.GetAttribute(objMappToElem, "output-on"))

        If strTmpApp = "" Then
            'don't need it
        ElseIf Left(strTmpApp, 1) = "~" Then
            Return strTmpApp
        Else

            strOwnerDefName = rXdU.GetOwnerDefName(objMappToElem, "")


            CreateStrOutputOn = PrepareExpression(strTmpApp _
                                        , False, True _
                                        , objMappToElem.parentNode _
                                        , objMappToElem.nodeName & "/output-on" _
                                        , "" _
                                        , "" _
                                        , strOwnerDefName _
                                        , "document" _
                                        , False, "" _
                                        , False _
                                        , "bool", False, False, False, False, False, False _
                                        , "", False)

            ' As in CreateStrInputOn, a nonzero mobjError makes the raw attribute text the result.
            If mobjError.Number <> 0 Then 'Unknown Error
                CreateStrOutputOn = strTmpApp 'just put the original value there
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads input-params, or output-params when blnOutput is set, and prepares the value of each
    ''' name=value part separately. The result is "~~" followed by the parts joined with "~~". For
    ''' parts sA=x and nB=2 it is "~~sA=&lt;prepared x&gt;~~nB=&lt;prepared 2&gt;".
    ''' </summary>
    Function CreateStrMappParams(ByRef objMappToElem As MSXML2.IXMLDOMElement _
            , ByRef objMppToAppElm As MSXML2.IXMLDOMElement _
            , Optional ByRef blnOutput As Boolean = False) As String
        Dim blnInputLink As Boolean
        Dim strAppDocument As String = ""
        Dim strDocument As String = ""
        Dim astrParams() As String
        Dim strTmpParams As String
        Dim strLeft As String
        Dim strRight As String
        Dim i As Short
        Dim strType As String = ""

        Dim strReturn As String = ""
        Dim strOwnerDefName As String

        CreateStrMappParams = ""

        strTmpParams = Trim(rpU.GetAttribute(objMappToElem, IIf(blnOutput, "output", "input") & "-params"))
        If strTmpParams = "" Then
            Exit Function
        End If
        ' A leading "~~" is the marker this function writes at the end, so already-processed text
        ' passes straight through.
        If Left(strTmpParams, 2) = "~~" Then
            CreateStrMappParams = strTmpParams
            Exit Function
        End If

        ' A mapp-to-app element has no ref to take a document name from, so strDocument stays
        ' empty for its input parameters.
        If objMappToElem.nodeName = "mapp-to-app" Then blnInputLink = True

        strOwnerDefName = rXdU.GetOwnerDefName(objMappToElem, "")

        ' Output parameters are prepared against the literal "document" and have no
        ' application:document source.
        If blnOutput Then
            strDocument = "document"
        Else
            strAppDocument = objMppToAppElm.getAttribute("application") + ":" + objMppToAppElm.getAttribute("document")
            If Not blnInputLink Then
                strDocument = rpU.SubstrAfter(rpU.SubstrAfter(objMappToElem.getAttribute("ref"), ":"), ":")
            End If
        End If

        astrParams = rXdU.ApposSenseSplitingParts(strTmpParams, "", "")

        For i = 0 To UBound(astrParams)
            On Error GoTo ErrHandler
            strLeft = Trim(rpU.SubstrBefore(astrParams(i), "="))
            If strLeft = "" Then Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 18, 5, 1, False, "", False))
            If Not rpU.IsItValidQName(strLeft, False, False, False) Then Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 18, 6, 1, False, "", False) & strLeft & rpLang("CblvCmpSpecFuns", 18, 6, 2, False, "", False))
            ' The first letter of the name picks the expression type: s, d or t give string, b
            ' gives boolean and n gives number. Because of Option Compare Text, capitals match
            ' too, and any other letter raises.
            Select Case Left(strLeft, 1)
                Case "s", "d", "t"
                    strType = "string"
                Case "b"
                    strType = "boolean"
                Case "n"
                    strType = "number"
                Case Else
                    Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 18, 7, 1, False, "", False) & strLeft & rpLang("CblvCmpSpecFuns", 18, 7, 2, False, "", False))
            End Select
            strRight = Trim(rpU.SubstrAfter(astrParams(i), "=")) 'its value
            If strRight = "" Then Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 18, 8, 1, False, "", False) & strLeft & rpLang("CblvCmpSpecFuns", 18, 8, 2, False, "", False))
            strReturn = PrepareExpression(strRight _
                                            , Not blnOutput, True _
                                            , objMappToElem.parentNode _
                                            , IIf(blnOutput, "output", "input") & "-params" _
                                            , strAppDocument _
                                            , "" _
                                            , strOwnerDefName _
                                            , strDocument _
                                            , False _
                                            , "" _
                                            , False _
                                            , strType, False, False, False, False, False, False _
                                            , "", False)

            ' On a PrepareExpression failure the whole raw attribute is returned, and the parts
            ' already converted are discarded.
            If mobjError.Number <> 0 Then 'Unknown Error
                Return strTmpParams
            End If
            ' Each element is overwritten in place, so the Join below emits the normalized names
            ' with their prepared values.
            astrParams(i) = strLeft & "=" & strReturn
        Next i
        CreateStrMappParams = "~~" & Join(astrParams, "~~")
        On Error GoTo 0
        Exit Function

' Records error 256, and the message names the input or output parameters.
ErrHandler:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 18, 9, 1, False, "", False) &
                                        IIf(blnOutput, "output", "input") &
                                                                        "-parameters. " &
                                                                         Err.Description
            .Number = 256
            .ProcedureName = "CreateStrMappParams"
            .Reference = rXdU.GetSegmentWayInXDS(objMappToElem)
        End With
        On Error GoTo 0
    End Function
    ''' <summary>
    ''' An empty mode gives all three modes allowed, and a missing element gives "". Otherwise a
    ''' ';'-separated list of identifier:value pairs is parsed, and any of insert, select or update
    ''' that is not listed defaults to "alowed".
    ''' </summary>
    Function CreateStrMappMode(ByRef strModeAttValue As String, ByRef objMappElem As MSXML2.IXMLDOMElement) As String
        CreateStrMappMode = ""
        Dim strValue As String
        Dim strSin As String
        Dim blnInsDenied As Boolean
        Dim blnSelDenied As Boolean
        Dim blnUpdDenied As Boolean
        Dim astrModes() As String
        Dim lin As Integer
        Dim i, z As Short
        If strModeAttValue = "" Then
            Return "insert:alowed;select:alowed;update:alowed"
        End If

        If objMappElem Is Nothing Then Exit Function

        ' For example, "update:Denied;" splits into "update:Denied" and an empty last part. The
        ' result is "insert:alowed;select:alowed;update:denied".
        astrModes = Split(strModeAttValue, ";", , vbTextCompare)
        On Error GoTo ErrHandler
        'take the mode identifiers
        For i = 0 To UBound(astrModes) 'three available(insert,select,update)
            On Error GoTo ErrHandler
            lin = InStr(1, astrModes(i), ":", vbTextCompare)
            If lin < 1 Then
                ' An empty part is tolerated only as the last one, as from a trailing ';'. A part
                ' without a colon anywhere else raises.
                If i = UBound(astrModes) And Trim(astrModes(i)) = "" Then 'its like an trailing ";"
                    Exit For
                End If
                Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 18, 10, 1, False, "", False))
            End If
            strValue = LCase(Trim(rpU.SubstrAfter(astrModes(i), ":")))
            strSin = LCase(Trim(Left(astrModes(i), lin - 1)))

            ' Every earlier part is known to contain a colon, since one without would already have
            ' raised. The case-insensitive compare makes "insert:alowed;INSERT:denied" a
            ' duplicate.
            For z = 0 To i - 1  'to avoid two values for the same mode identifier
                If strSin = Trim(Left(astrModes(z), InStr(1, astrModes(z), ":", vbTextCompare) - 1)) Then
                    Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 18, 11, 1, False, "", False) & strSin & rpLang("CblvCmpSpecFuns", 18, 11, 2, False, "", False))
                End If
            Next
            'prepare the structure
            Select Case strSin
                Case "insert", "select", "update"
                    ' Only the spellings "alowed" and "denied" are accepted, so "allowed" raises.
                    If strValue <> "alowed" And strValue <> "denied" Then
                        Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 19, 1, 1, False, "", False) & strValue & rpLang("CblvCmpSpecFuns", 19, 1, 2, False, "", False))
                    ElseIf strValue = "denied" Then
                        Select Case strSin
                            Case "insert"
                                blnInsDenied = True
                            Case "select"
                                blnSelDenied = True
                            Case "update"
                                blnUpdDenied = True
                        End Select
                    End If
                Case Else
                    Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 19, 2, 1, False, "", False) & strSin & rpLang("CblvCmpSpecFuns", 19, 2, 2, False, "", False))
            End Select
        Next i
        CreateStrMappMode = "insert:" & IIf(blnInsDenied, "denied", "alowed") & _
                                            ";select:" & IIf(blnSelDenied, "denied", "alowed") & _
                                            ";update:" & IIf(blnUpdDenied, "denied", "alowed")
        On Error GoTo 0
        Exit Function

' Records error 248, and the description includes the node name of objMappElem.
ErrHandler:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 19, 3, 1, False, "", False) & objMappElem.nodeName & ". " & _
                        Err.Description
            .Number = 248
            .ProcedureName = "CreateStrMappMode"
            .Reference = rXdU.GetSegmentWayInXDS(objMappElem)
        End With
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' The argument is not read, and the result is always "".
    ''' </summary>
    Function CreateStrNodeTemp(ByRef strAttribVal As String) As String
        CreateStrNodeTemp = ""
    End Function
End Class
