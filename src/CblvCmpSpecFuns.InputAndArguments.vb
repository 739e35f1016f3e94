' Converts segment attribute text into normalized forms for three settings: an input description,
' an argument list and a main-action flag. CreateStrInputToFType parses the input text into a
' CblvCompositeProperty and picks the input type from the element's data type. It then checks the
' parts against the list allowed for that type, writes the resulting expression to the element's
' f-type attribute and returns the recomposed text. CreateStrArguments splits the argument list,
' completes each XPath from the action node's parent, checks its syntax and joins the results
' again. All three methods report failures through the shared mobjError, and CreateStrArguments
' also stops on any nonzero mobjError.Number it finds after a call.
Option Compare Text
Partial Friend Class CblvCmpSpecFuns

    'local variable(s) to hold property value(s)

    Public Function CreateStrInputToFType(ByRef strSegmentAttribute As String, _
                                   ByRef objElementElement As MSXML2.IXMLDOMElement, _
                                   Optional ByRef strSourceAttribute As String = "") As String

        ' Or evaluates both sides, so the linked-offer attribute is read even when the element
        ' already has select children; either one makes the input a linked offer.
        Dim blnLinkedOffer As Boolean = (objElementElement.selectNodes("select").length <> 0) Or (rpU.GetAttribute(objElementElement, "linked-offer") <> "")
        Dim strInput As String

        Dim cinput As New CblvCompositeProperty
        Dim blnRadioButton As Boolean = False

        ' Normalizes a Nothing argument so the comparisons below work; because the parameter is
        ' ByRef, the caller's variable is changed too.
        If IsNothing(strSourceAttribute) Then strSourceAttribute = ""
        ' The segment attribute takes priority over the source attribute; for example, an empty
        ' segment attribute with a non-empty source attribute parses the source text.
        If strSegmentAttribute <> "" Then
            strInput = strSegmentAttribute
        ElseIf strSourceAttribute <> "" Then
            strInput = strSourceAttribute
        Else
            strInput = ""
        End If

        ' If parsing fails, the parser's error is adopted and the raw text is returned unchanged,
        ' skipping the error block at Exit_Sub.
        If Not cinput.ReadContent("input", strInput, False) Then
            mobjError.AdoptContent(cinput.RpError)
            GoTo Exit_Function
        End If

        blnRadioButton = ("radiobutton" = Trim(LCase(cinput.GetPartValue("type"))))

        ' The data type comes from the word "type" in the "data" attribute, while the length and
        ' the harmony check later read the separate "d-type" attribute.
        Dim strDType As String = rpU.GetWordValue(objElementElement.getAttribute("data"), "type", False)

        ' Option Compare Text makes these string cases match regardless of letter case. For the
        ' text-like types, an explicit radiobutton is kept; otherwise a linked offer becomes a
        ' dropdown and anything else becomes a field, or a textarea for "text".
        Select Case strDType
            Case "char"
                cinput.SetPartValue("type", IIf(blnRadioButton, "radiobutton", IIf(blnLinkedOffer, "dropdown", "field")), True)
            Case "varchar"
                cinput.SetPartValue("type", IIf(blnRadioButton, "radiobutton", IIf(blnLinkedOffer, "dropdown", "field")), True)
            Case "text"
                cinput.SetPartValue("type", IIf(blnRadioButton, "radiobutton", IIf(blnLinkedOffer, "dropdown", "textarea")), True)
            Case "key"
                cinput.SetPartValue("type", IIf(blnRadioButton, "radiobutton", IIf(blnLinkedOffer, "dropdown", "field")), True)
            Case "number"
                cinput.SetPartValue("type", IIf(blnRadioButton, "radiobutton", IIf(blnLinkedOffer, "dropdown", "field")), True)
            Case "currency"
                cinput.SetPartValue("type", IIf(blnRadioButton, "radiobutton", IIf(blnLinkedOffer, "dropdown", "field")), True)
            Case "date", "time"
                cinput.SetPartValue("type", IIf(blnRadioButton, "radiobutton", IIf(blnLinkedOffer, "dropdown", "field")), True)
                cinput.SetPartValue("nature", strDType, True)
            Case "date-time"
                cinput.SetPartValue("type", IIf(blnRadioButton, "radiobutton", IIf(blnLinkedOffer, "dropdown", "field")), True)
                cinput.SetPartValue("nature", "dateTime", True)
                ' Fixes the length at 20 characters for combined date and time values.
                cinput.SetPartValue("length", "20", True)
            Case "image", "video"
                cinput.SetPartValue("type", strDType, True)
                ' Images and videos get a square box, with height and width both taken from the
                ' same standard size setting.
                cinput.SetPartValue("height", CStr(rpSettings.AppSettings.PagesStandImgSize), True)
                cinput.SetPartValue("width", CStr(rpSettings.AppSettings.PagesStandImgSize), True)
            Case "file"
                cinput.SetPartValue("type", "file", True)
                cinput.SetPartValue("size", "big", True)
                cinput.SetPartValue("show-name", "false", True)
            Case "boolean"
                If blnRadioButton Then
                    cinput.SetPartValue("type", "radiobutton", True)
                ElseIf LCase(Trim(rpU.GetAttribute(objElementElement, "initial"))) = "null" Then
                    cinput.SetPartValue("type", "checkdouble", True)
                Else
                    cinput.SetPartValue("type", "checkbox", True)
                End If
            ' Unlisted data types keep whatever type the parsed input text already held.
            Case Else
        End Select

        Dim strType As String = cinput.GetPartValue("type")
        Dim strCriteria As String
        Dim lngMaxLength As Short
        Dim strInputType As String
        Dim strExpression As String
        Dim strMissingParts As String

        ' A linked offer can only be shown as a dropdown or radiobutton. For example, an image
        ' element with select children still reaches this point as an image and is rejected with
        ' error 144.
        If blnLinkedOffer And strType <> "dropdown" And strType <> "radiobutton" Then
            strInputType = rpLang("CblvCmpSpecFuns", 9, 1, 1, False, "", False)
            GoTo Exit_Sub
        End If

        ' Each case sets strCriteria, the part names allowed for that type, and strExpression, the
        ' short code stored in f-type.
        Select Case strType
            Case "field"
                strCriteria = "type,length,nature,head-width-infl,mask,separator,style-class,style-class-of-label,style-class-of-value"
                lngMaxLength = MaxTextLen(objElementElement.getAttribute("d-type"), False)
                ' Caps the length at the standard field length; lngMaxLength is a Short, so
                ' MaxTextLen must return a value within that range.
                If lngMaxLength > rpSettings.AppSettings.PagesStandFieldLength Then lngMaxLength = rpSettings.AppSettings.PagesStandFieldLength
                cinput.SetPartValue("length", CStr(lngMaxLength), True)
                If strDType = "currency" Then
                    cinput.SetPartValue("nature", "unders", True)
                    cinput.SetPartValue("separator", "true", True)
                ElseIf strDType = "date" Or strDType = "time" Then
                    cinput.SetPartValue("nature", strDType, True)
                ElseIf strDType = "date-time" Then
                    cinput.SetPartValue("nature", "dateTime", True)
                Else
                    cinput.SetPartValue("nature", "none", True)
                End If
                cinput.SetPartValue("separator", "false", True)
                ' For example, a length of 30 with nature none gives "txf(30,false,false)", and a
                ' date field gives "txf(30,date,false)".
                strExpression = "txf(" & _
                                cinput.GetPartValue("length") & "," & _
                                Replace(cinput.GetPartValue("nature"), "none", "false") & "," & _
                                IIf(cinput.GetPartBooleanVal("separator"), "true", "false") & ")"
                GoTo Validate
            Case "textarea"
                strCriteria = "type,length,nature,line,head-width-infl,mask,style-class,lines,style-class-of-label,style-class-of-value"
                cinput.SetPartValue("length", CStr(rpSettings.AppSettings.PagesStandTextareaLength), True)
                cinput.SetPartValue("lines", CStr(rpSettings.AppSettings.PagesStandTextareaHeight), True)

                ' Rich text keeps its nature and marks rtf post-processing in the element's
                ' dad-info. Any other nature is reset to none, and the post-process parts are
                ' cleared only when a dad-info attribute already exists, so no attribute is
                ' created for plain text.
                If Trim(LCase(cinput.GetPartValue("nature"))) = "richtext" Then
                    cinput.SetPartValue("nature", "richtext", False)
                    rXdU.setDadInfoPart(objElementElement, "input-post-process", "rtf")
                    rXdU.setDadInfoPart(objElementElement, "output-post-process", "rtf")
                Else
                    cinput.SetPartValue("nature", "none", True)
                    If Not objElementElement.getAttributeNode("dad-info") Is Nothing Then
                        rXdU.setDadInfoPart(objElementElement, "input-post-process", "")
                        rXdU.setDadInfoPart(objElementElement, "output-post-process", "")
                    End If
                End If

                ' A lines value of "flexible" is written as -1; for example, a length of 500 with
                ' flexible lines gives "txa(500,-1)".
                strExpression = "txa(" & _
                                cinput.GetPartValue("length") & "," & _
                                Replace(cinput.GetPartValue("lines"), "flexible", "-1") & ")"
            Case "checkbox"
                strCriteria = "type,head-width-infl,mask,style-class,style-class-of-label,style-class-of-value"
                strExpression = "chb"
            Case "checkdouble"
                strCriteria = "type,head-width-infl,mask,style-class,yes-label,no-label,style-class-of-label,style-class-of-value"
                cinput.SetPartValue("yes-label", rpSettings.AppSettings.PagesStandCheckDoubleYes, True)
                cinput.SetPartValue("no-label", rpSettings.AppSettings.PagesStandCheckDoubleNo, True)
                ' The yes and no labels come from settings and are embedded verbatim, for example
                ' "chd(Yes,No)".
                strExpression = "chd(" & _
                                cinput.GetPartValue("yes-label") & "," & _
                                cinput.GetPartValue("no-label") & ")"
            Case "dropdown"
                strCriteria = "type,length,head-width-infl,style-class,style-class-of-label,style-class-of-value"
                ' A dropdown needs linked options to list, so without a linked offer it is
                ' rejected.
                If Not blnLinkedOffer Then
                    strInputType = rpLang("CblvCmpSpecFuns", 28, 5, 1, False, "", False)
                    GoTo Exit_Sub
                End If
                cinput.SetPartValue("length", CStr(MaxSelectOptionLength(objElementElement)), True)
                strExpression = "drd(" & cinput.GetPartValue("length") & ")"
            ' The expression follows the data behind the radio buttons: linked options give the
            ' same drd code as a dropdown, a boolean gives chb, and anything else gives a text
            ' field code.
            Case "radiobutton"
                strCriteria = "type,layout,length,head-width-infl,style-class,style-class-of-label,style-class-of-value"
                If blnLinkedOffer Then
                    cinput.SetPartValue("length", CStr(MaxSelectOptionLength(objElementElement)), True)
                    strExpression = "drd(" & cinput.GetPartValue("length") & ")"
                ElseIf strDType = "boolean" Then
                    strExpression = "chb"
                Else
                    strExpression = "txf(" & cinput.GetPartValue("length") & ",none,false)"
                End If
            Case "image"
                strCriteria = "type,height,width,head-width-infl,style-class,style-class-of-label,style-class-of-value"
                strExpression = "img(" & _
                                cinput.GetPartValue("width") & "," & _
                                cinput.GetPartValue("height") & ")"
            Case "video"
                strCriteria = "type,height,width,head-width-infl,style-class,style-class-of-label,style-class-of-value"
                strExpression = "vid(" & _
                                cinput.GetPartValue("width") & "," & _
                                cinput.GetPartValue("height") & ")"
            Case "file"
                strCriteria = "type,size,show-name,style-class,head-width-infl,style-class-of-label,style-class-of-value"
                strExpression = "fil(" & _
                                cinput.GetPartValue("size") & "," & _
                                cinput.GetPartValue("show-name") & ")"
                ' A file input whose size is none and whose show-name is false is rejected as
                ' error 144.
                If strExpression = "fil(none,false)" Then
                    strInputType = rpLang("CblvCmpSpecFuns", 28, 4, 1, False, "", False)
                    GoTo Exit_Sub
                End If
            ' Unknown types get empty criteria and an empty expression, and are still validated
            ' below.
            Case Else
                strCriteria = ""
                strExpression = ""
        End Select

Validate:
        strMissingParts = ""
        ' On failure, ExistOnlyPartsIn fills strMissingParts, and the message combines it with the
        ' type and the allowed part list.
        If Not cinput.ExistOnlyPartsIn(strCriteria, strMissingParts) Then
            strInputType = rpLang("CblvCmpSpecFuns", 29, 12, 1, False, "", False) & _
                           strMissingParts & rpLang("CblvCmpSpecFuns", 29, 12, 2, False, "", False) & strType & rpLang("CblvCmpSpecFuns", 29, 12, 3, False, "", False) & strCriteria
            GoTo Exit_Sub
        ElseIf IsDTypeInHarmonyWithFType(strExpression, objElementElement.getAttribute("d-type")) Then
            objElementElement.setAttribute("f-type", strExpression)
            strInput = cinput.ComposeContent()
        End If
        GoTo Exit_Function

Exit_Sub:
        ' Every rejection path arrives here with its detail in strInputType; the caller still
        ' receives the unnormalized input text.
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 9, 12, 1, False, "", False) & strInputType
            .ProcedureName = "CreateStrInputToFType"
            .Number = 144
        End With

Exit_Function:
        CreateStrInputToFType = strInput

    End Function


    '-------------------------------------------------------------------------------------
    ' CreateStrArguments
    '
    ' Inputs: objActionNode, strSegmentAttribute
    '       The XPaths of the arguments are completed starting from the parent
    '       node of objActionNode
    '
    ' Returns: the checked arguments joined by "~x", or the segment attribute on error
    '-------------------------------------------------------------------------------------
    Public Function CreateStrArguments(ByRef objActionNode As MSXML2.IXMLDOMElement, ByRef strSegmentAttribute As String) As String

        ' Inputs: the segment attribute and the action node whose parent anchors the XPaths.
        ' Returns: the checked arguments joined by "~x", or the segment attribute on any error.
        ' Text that is empty or starts with "~" is returned unchanged without parsing.
        Dim strArguments As String = Trim(strSegmentAttribute)
        Dim arrArgument() As String
        Dim arrPart() As String
        Dim lngC As Short

        Dim strCompleteXPath As String

        If strArguments = "" Then GoTo Exit_Function
        If Left(strArguments, 1) = "~" Then GoTo Exit_Function

        ' On any failure from here on, the original untrimmed attribute is returned, discarding
        ' arguments already completed in the loop.
        strArguments = RecognizeExpression(strArguments, "arguments", False, True, False)
        If mobjError.Number <> 0 Then
            strArguments = strSegmentAttribute
            GoTo Exit_Function
        End If

        arrArgument = Split(strArguments, "~xx")
        For lngC = 0 To UBound(arrArgument) Step 1
            With objActionNode
                strCompleteXPath = CompleteXPathInExpression(arrArgument(lngC), .parentNode, "arguments", "", "", "", "document", False, "", False, False, False, False, "", Nothing)
            End With
            ' A result starting with this marker means the XPath could not be completed, so error
            ' 1000 is set and the tail of the returned text is recorded as a stop reason on the
            ' parent node.
            If Left(strCompleteXPath, 20) = "Source Not Completed" Then
                mobjError.Number = 1000
                rXdU.SetStopReason(objActionNode.parentNode, rpLang("CblvCmpSpecFuns", 9, 2, 1, False, "", False) & Mid(strCompleteXPath, 20), False, False, False)
                strArguments = strSegmentAttribute
                GoTo Exit_Function
            End If
            If mobjError.Number <> 0 Then
                strArguments = strSegmentAttribute
                GoTo Exit_Function
            End If
            arrArgument(lngC) = strCompleteXPath
            arrPart = CheckExpressSyntax(arrArgument(lngC), False, "arguments", False, _
                                         False, False, False, False, False)
            ' Rebuilds the argument from the first character of the first syntax part plus the
            ' second part; the error check comes after this assignment, but an error still returns
            ' the original attribute.
            arrArgument(lngC) = Left(arrPart(0), 1) & arrPart(1)
            If mobjError.Number <> 0 Then
                strArguments = strSegmentAttribute
                GoTo Exit_Function
            End If
        Next lngC
        strArguments = Join(arrArgument, "~x")

Exit_Function:
        CreateStrArguments = strArguments

    End Function


    '-------------------------------------------------------------------------------------
    ' CreateStrMainAction
    '
    ' Purpose: returns the Main Action reading the segment attribute
    '-------------------------------------------------------------------------------------
    Public Function CreateStrMainAction(ByRef strSegmentAttribute As String, _
                                        ByRef strTriggerName As String, _
                                        ByRef strValidation As String) As String

        ' An empty trigger name defaults to "button", and because the parameter is ByRef, the
        ' caller's variable is changed too.
        If strTriggerName = "" Then strTriggerName = "button"

        ' Only "true", "yes" or "1", trimmed and in any case, turn on the main action; every other
        ' value, "false" included, gives an empty result.
        Select Case LCase(Trim(strSegmentAttribute))

            Case "true", "yes", "1"
                ' A main action needs a button or tool trigger, or validation equal to "true";
                ' otherwise error 645 is set and the attribute is returned as given instead of
                ' "true".
                If strTriggerName <> "button" And strTriggerName <> "tool" And strValidation <> "true" Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = rpLang("CblvCmpSpecFuns", 9, 13, 1, False, "", False)
                        .Number = 645
                        .ProcedureName = "CreateStrMainAction"
                    End With
                    CreateStrMainAction = strSegmentAttribute
                Else
                    CreateStrMainAction = "true"
                End If

            Case Else
                CreateStrMainAction = ""

        End Select

    End Function


End Class
