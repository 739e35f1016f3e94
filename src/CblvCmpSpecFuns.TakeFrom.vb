' Resolves and checks the source paths that segment definitions in an MSXML document carry, and
' derives type checks and display widths for fields. CreateStrTakeFrom works out a segment's
' take-from path from its own attribute, from a redirected service segment, or from its parent
' area. CreateStrStartingSpecification turns a starting-specification attribute into a prepared
' boolean expression against the segment's source document. The private helpers compare a d-type
' with an f-type, size select options and formatted values, merge semicolon-separated section
' lists and attach secrecy levels. Failures go into the shared mobjError object rather than being
' raised, and several paths still return a string, so the return value alone does not show
' success. Option Compare Text makes every = and <> string test below case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports MSXML2
Partial Friend Class CblvCmpSpecFuns
	
	' This function returns the string of the path to source data.
	
    Public Function CreateStrTakeFrom(ByRef objSegmentNode As IXMLDOMNode) As String
        ' Works in this order. A segment that already has xtake-from-way returns its take-from
        ' unchanged. One failing CheckJoinFrom gets "". One with no take-from inherits from a
        ' redirect-ref target or its parent area. An explicit take-from is trimmed and
        ' syntax-checked.
        Const cstrThisClass As String = "CblvCmpSpecFuns"
		
        Dim strSourceWay As String
        Dim objIXMLSegmentElement As IXMLDOMElement
        Dim OwnerServicesNode As IXMLDOMNode
        Dim strParentTakeFrom As String
        Dim strParentXTakeFromWay As String
        '
        strSourceWay = ""
        OwnerServicesNode = Nothing
        strParentTakeFrom = ""
        CreateStrTakeFrom = ""
		
        ' A Nothing node returns "" and sets no error.
        If objSegmentNode Is Nothing Then Exit Function
		
        ' The node is cast to an element so getAttribute can be used; getAttribute gives DBNull
        ' for an absent attribute, which the IsDBNull tests detect.
        objIXMLSegmentElement = objSegmentNode
		
        If Not IsDBNull(objIXMLSegmentElement.getAttribute("xtake-from-way")) Then
            CreateStrTakeFrom = CStr(objIXMLSegmentElement.getAttribute("take-from"))
            Exit Function
        End If
		
        'we can get take-from of the segment itself only if the "xtake-from-way" attribute is not set
        If Not CheckJoinFrom(objIXMLSegmentElement) Then
            ' strSourceWay is still "" here, so a segment that fails the join check gets an empty
            ' path.
            CreateStrTakeFrom = strSourceWay
            Exit Function
        End If
        ' With the automatic update there is a problem for segments which
        ' has no take-from attribute ==> We switch off from;
        Dim strSegmentName As String
        Dim blnIsServiceSegment As Boolean
        Dim objServiceContentNode As IXMLDOMNode
        Dim objServiceSegmentNode As IXMLDOMElement
        Dim strStartValue As String
        Dim strParentTakeFromWay As String
		
        strSegmentName = CStr(objIXMLSegmentElement.getAttribute("name"))
		
        If IsDBNull(objIXMLSegmentElement.getAttribute("take-from")) Then
            strSourceWay = "" 'take-from attribute does not exists
        Else
            ' All spaces are stripped, so "/ a / b" becomes "/a/b" before any test.
            strSourceWay = RpTransfer.rpU.RemoveAllSpaces(CStr(objIXMLSegmentElement.getAttribute("take-from")))
        End If
		
        blnIsServiceSegment = objSegmentNode.parentNode.nodeName = "services"
		
        ' Only a parent named area supplies an inherited take-from and xtake-from-way; for any
        ' other parent both stay empty.
        If objSegmentNode.parentNode.nodeName <> "area" Then
            strParentTakeFrom = ""
            strParentTakeFromWay = ""
        Else
            strParentTakeFrom = RpTransfer.rpU.GetAttribute(CType(objSegmentNode.parentNode, MSXML2.IXMLDOMElement), "take-from")
            strParentTakeFromWay = RpTransfer.rpU.GetAttribute(CType(objSegmentNode.parentNode, MSXML2.IXMLDOMElement), "xtake-from-way")
        End If
        If blnIsServiceSegment Then
            ' The content node beside the services node is looked up only for service segments,
            ' and only the service branch below reads it.
            objServiceContentNode = objSegmentNode.parentNode.parentNode.selectSingleNode("./content")
        End If
		
        Dim strRedirFromAttr As String
        Dim strSegXFromWay As String
        strRedirFromAttr = RpTransfer.rpU.GetAttribute(objIXMLSegmentElement, "redirect-ref")
		
		
        If strSourceWay = "" Then
            ' We have no take-from attribute in the segment definition
            If strRedirFromAttr <> "" Then
                ' With a redirect, the referenced segment is found under the owner's services node
                ' by converting the reference to a path.
                OwnerServicesNode = RpTransfer.rXdU.GetOwnerDefNode(objSegmentNode, False)
                objServiceSegmentNode = OwnerServicesNode.selectSingleNode("services" & RpTransfer.rXdU.ConvertReferenceToXDSPath(strRedirFromAttr, False, False))
                ' The redirect target must already carry xtake-from-way, so it has to be resolved
                ' before this segment; otherwise a stop reason is written on the segment, error
                ' 1000 is set and "" is returned.
                If RpTransfer.rpU.GetAttribute(objServiceSegmentNode, "xtake-from-way") = "" Then
                    mobjError.Number = 1000
                    RpTransfer.rXdU.SetStopReason(objIXMLSegmentElement, RpTransfer.rpLang(cstrThisClass, 26, 10, 1, False, "", False) & strRedirFromAttr & RpTransfer.rpLang(cstrThisClass, 26, 10, 2, False, "", False), False, False, False)
                    CreateStrTakeFrom = strSourceWay
                    Exit Function
                End If
                ' An ancestor has take-from
                ' We shall have already updated the parent take-from, so:
                strStartValue = RpTransfer.rpU.GetAttribute(objServiceSegmentNode, "xtake-from-way")
                strSegXFromWay = RpTransfer.rpU.GetAttribute(CType(objSegmentNode.parentNode, MSXML2.IXMLDOMElement), "xtake-from-way")
                ' The result joins the target's resolved path with the parent's xtake-from-way
                ' through MakeDashedPath.
                CreateStrTakeFrom = MakeDashedPath(strStartValue, strSegXFromWay)
                Exit Function
            Else
                If blnIsServiceSegment Then
                    ' Example: a service segment named orders returns "/orders" when the content
                    ' node has an area whose name attribute is orders.
                    If (objServiceContentNode.selectNodes("./area[@name='" & strSegmentName & "']").length > 0) Then
                        CreateStrTakeFrom = "/" & strSegmentName
                    Else
                        ' With no matching area, the application setting chooses between error 72
                        ' with an empty result and the "#special" marker.
                        If RpTransfer.rpSettings.AppSettings.StopOnSpecialService Then
                            With mobjError
                                .ClassName = "CblvCmpSpecFuns"
                                .Description = RpTransfer.rpLang(cstrThisClass, 44, 1, 1, False, "", False)
                                .Number = 72
                                .ProcedureName = "CreateStrTakeFrom"
                            End With
                            CreateStrTakeFrom = "" 'directive 249:remove incorrect take-from from service or object that make not exist any more
                        Else
                            CreateStrTakeFrom = "#special"
                        End If
                    End If
                    Exit Function
                Else
                    ' A "#special" parent cannot be inherited from, so its child segments get
                    ' error 72 and an empty path.
                    If strParentTakeFrom = "#special" Then
                        With mobjError
                            .ClassName = "CblvCmpSpecFuns"
                            .Description = RpTransfer.rpLang(cstrThisClass, 26, 11, 1, False, "", False)
                            .Number = 72
                            .ProcedureName = "CreateStrTakeFrom"
                        End With
                        CreateStrTakeFrom = "" 'directive 249:remove incorrect take-from from service or object that make not exist any more
                    Else
                        ' Example: a parent take-from P gives ConvertAllStepsToDashes(P) followed
                        ' by "/orders" for a segment named orders.
                        CreateStrTakeFrom = RpTransfer.rXdU.ConvertAllStepsToDashes(strParentTakeFrom) & "/" & strSegmentName
                    End If
                    Exit Function
                End If
            End If
        End If 'If strSourceWay = "" Then
        'Create the filter expression for take-from attribute value syntax tests
        Dim strKeyRef As String
        strSourceWay = VB.Trim(strSourceWay)
		
        ' Example: "a/b" lacks the leading slash, so error 66 is set and the function ends with
        ' the empty result assigned at the start.
        If VB.Left(strSourceWay, 1) <> "/" Then
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = RpTransfer.rpLang(cstrThisClass, 27, 1, 1, False, "", False) & strSourceWay & RpTransfer.rpLang(cstrThisClass, 27, 1, 2, False, "", False)
                .Number = 66
                .ProcedureName = "CreateStrTakeFrom"
            End With
        Else
            ' A path ending in /dkey or /skey, in any case, is a key reference and only element
            ' nodes may use one; others get error 110 and "".
            If (Right(strSourceWay, 5) = "/dkey" Or Right(strSourceWay, 5) = "/skey") Then
                If objIXMLSegmentElement.nodeName <> "element" Then
                    'only fields can have take-from pointing to a d key
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang(cstrThisClass, 27, 2, 1, False, "", False) & strSourceWay & RpTransfer.rpLang(cstrThisClass, 27, 2, 2, False, "", False)
                        .Number = 110
                        .ProcedureName = "CreateStrTakeFrom"
                    End With
                    Exit Function
                End If
                strParentXTakeFromWay = strParentTakeFromWay
                ' Dashes in the path are replaced with names taken from the parent's
                ' xtake-from-way; the third argument is localized text that includes the segment
                ' name.
                strKeyRef = ReplaceDashesByNamesFromParentSourceWay(strSourceWay, strParentXTakeFromWay, RpTransfer.rpLang(cstrThisClass, 27, 3, 1, False, "", False) & strSegmentName & "' ")
                ' Any error from the replacement ends the function with an empty result.
                If mobjError.Number Then Exit Function
                ' validity test : same area, field that is the key alliance of a file or a service field
                If Not IsKeyReferenceValid(strKeyRef, objSegmentNode) Then
                    mobjError.Number = 1000
                    RpTransfer.rXdU.SetStopReason(objIXMLSegmentElement, RpTransfer.rpLang(cstrThisClass, 27, 4, 1, False, "", False), False, False, False)
                    CreateStrTakeFrom = strSourceWay
                    Exit Function
                End If
            End If
            CreateStrTakeFrom = strSourceWay
        End If
    End Function
	
	
	' This function returns the string with a starting-specification for tests in file conditions.
	
    Public Function CreateStrStartingSpecification(ByRef objSegmentElm As IXMLDOMElement, ByRef objSourceElm As IXMLDOMElement) As String
        ' Returns "" when the attribute is empty or starts with "~", such as the "~kwnone" this
        ' function produces. It also returns "" when the xwritten-source text before ":" is own,
        ' for example "own:x".
        Const cstrThisClass As String = "CblvCmpSpecFuns"
		
        Dim strStartSpec As String
        Dim strSourceDocName As String
        Dim strErrorDesc As String
		
        CreateStrStartingSpecification = ""
        strStartSpec = Trim(RpTransfer.rpU.GetAttribute(objSegmentElm, "starting-specification"))
        If (strStartSpec = "") Or (Left(strStartSpec, 1) = "~") Then Exit Function

        If RpTransfer.rpU.SubstrBefore(RpTransfer.rpU.GetAttribute(objSegmentElm, "xwritten-source"), ":") = "own" Then Exit Function
        strSourceDocName = RpTransfer.rXdU.GetDocumentNameFromXDSPath(RpTransfer.rpU.GetAttribute(objSegmentElm, "xsource-way"))
        ' Without a source document name the raw specification is returned, and the label below
        ' sets error 148.
        If strSourceDocName = "" Then
            strErrorDesc = RpTransfer.rpLang(cstrThisClass, 27, 5, 1, False, "", False)
            CreateStrStartingSpecification = strStartSpec
            GoTo ERR_CreateStrStartingSpecification
        End If
        ' The keyword none in any case becomes "~kwnone" instead of a parsed expression.
        If LCase(Trim(strStartSpec)) = "none" Then
            CreateStrStartingSpecification = "~kwnone"
        Else
            ' The specification is prepared as a boolean expression against the source document;
            ' if mobjError is set, the raw text is returned instead.
            CreateStrStartingSpecification = PrepareExpression(strStartSpec, True, True, objSegmentElm, "starting-specification", strSourceDocName, "", "", "document", True, "", False, "boolean", False, False, False, False, False, False, "", False)
            If mobjError.Number Then CreateStrStartingSpecification = strStartSpec
        End If

        Exit Function
' Reached only through the GoTo above; the normal path leaves at the Exit Function before it.
ERR_CreateStrStartingSpecification: 
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = strErrorDesc
            .Number = 148
            .ProcedureName = "CreateStrViewOfFilter"
        End With
    End Function
	
    ''' <summary>
    ''' Compares the first four characters of the d-type with the first three of the f-type. An
    ''' empty d-type or an unlisted f-type prefix returns True. A mismatch sets mobjError and
    ''' returns False. Example: f-type "chb…" with d-type "numb(5,0)" gives "numb", not "bool", so
    ''' error 117 and False.
    ''' </summary>
    Private Function IsDTypeInHarmonyWithFType(ByVal strFType As String, ByVal strDType As String) As Boolean
        ' Purpose : This function tests if a d-type is convertible in the actual f-type because in any select option the f-type can change.
        '
        Const cstrThisClass As String = "CblvCmpSpecFuns"
		
        IsDTypeInHarmonyWithFType = True
        ' strDType is ByVal, so this truncation does not reach the caller.
        strDType = Left(strDType, 4)
        If strDType = "" Then Exit Function
        Select Case Left(strFType, 3)
            Case "txf" 'KIT 3.0 TEXT INPUT FIELD
                ' Text input accepts date, time, numeric, key, character and currency types and
                ' text; the drop-down case below accepts the same set without text.
                If (strDType <> "date" And strDType <> "time" And strDType <> "dttm" And strDType <> "numb" And strDType <> "nkey" And strDType <> "char" And strDType <> "varc" And strDType <> "curr" And strDType <> "text") Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang(cstrThisClass, 28, 8, 1, False, "", False)
                        .Number = 116
                        .ProcedureName = "IsDTypeInHarmonyWithFType"
                    End With
                    IsDTypeInHarmonyWithFType = False
                End If
            Case "chb", "chd" 'KIT 3.0 CHECKBOX
                If strDType <> "bool" Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang(cstrThisClass, 28, 9, 1, False, "", False)
                        .Number = 117
                        .ProcedureName = "IsDTypeInHarmonyWithFType"
                    End With
                    IsDTypeInHarmonyWithFType = False
                End If
            Case "img" 'KIT 3.0 IMAGE
                If strDType <> "imag" Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang(cstrThisClass, 28, 10, 1, False, "", False)
                        .Number = 118
                        .ProcedureName = "IsDTypeInHarmonyWithFType"
                    End With
                    IsDTypeInHarmonyWithFType = False
                End If
            Case "vid" 'KIT 3.0 VIDEO
                If strDType <> "vide" Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang(cstrThisClass, 28, 11, 1, False, "", False)
                        ' Image, video and file mismatches share error 118 and differ only in
                        ' their description.
                        .Number = 118
                        .ProcedureName = "IsDTypeInHarmonyWithFType"
                    End With
                    IsDTypeInHarmonyWithFType = False
                End If
            Case "fil" 'KIT 3.0 FILE
                If strDType <> "file" Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang(cstrThisClass, 29, 1, 1, False, "", False)
                        .Number = 118
                        .ProcedureName = "IsDTypeInHarmonyWithFType"
                    End With
                    IsDTypeInHarmonyWithFType = False
                End If
            Case "txa" 'KIT 3.0 TEXT AREA
                If strDType <> "text" And strDType <> "varc" Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang(cstrThisClass, 29, 2, 1, False, "", False)
                        .Number = 119
                        .ProcedureName = "IsDTypeInHarmonyWithFType"
                    End With
                    IsDTypeInHarmonyWithFType = False
                End If
            Case "drd" 'KIT 3.0 DROP DOWN LIST
                If (strDType <> "date" And strDType <> "time" And strDType <> "dttm" And strDType <> "numb" And strDType <> "nkey" And strDType <> "char" And strDType <> "varc" And strDType <> "curr") Then
                    With mobjError
                        .ClassName = "CblvCmpSpecFuns"
                        .Description = RpTransfer.rpLang(cstrThisClass, 29, 3, 1, False, "", False)
                        .Number = 120
                        .ProcedureName = "IsDTypeInHarmonyWithFType"
                    End With
                    IsDTypeInHarmonyWithFType = False
                End If
        End Select
    End Function
	
    ''' <summary>
    ''' Without linked-offer, the result is the longest content attribute among select/option
    ''' children, or 20 when there are none or all are empty; options "Yes" and "Maybe" give 5. With
    ''' linked-offer, the width comes from the d-type instead.
    ''' </summary>
    Private Function MaxSelectOptionLength(ByRef objElementElement As IXMLDOMElement) As Short
		
        Dim objOptionList As IXMLDOMNodeList
        Dim i As Integer
        Dim intCurOptLen As Short
        Dim strDType As String
		
        If Trim(RpTransfer.rpU.GetAttribute(objElementElement, "linked-offer")) = "" Then
            '*Select option in field
            MaxSelectOptionLength = 0
            objOptionList = objElementElement.selectNodes("select/option")
            For i = 0 To objOptionList.length - 1
                intCurOptLen = Len(RpTransfer.rpU.GetAttribute(CType(objOptionList.item(i), MSXML2.IXMLDOMElement), "content"))
                If intCurOptLen > MaxSelectOptionLength Then
                    MaxSelectOptionLength = intCurOptLen
                End If
            Next
            If MaxSelectOptionLength = 0 Then MaxSelectOptionLength = 20
        Else
            strDType = objElementElement.getAttribute("d-type")
            Select Case Left(strDType, 4)
                Case "char", "varc", "text", "imag", "bool"
                    ' Character, text, image, boolean and file types all take the
                    ' PagesNumberLength setting rather than a width of their own.
                    MaxSelectOptionLength = RpTransfer.rpSettings.AppSettings.PagesNumberLength
                Case "file"
                    MaxSelectOptionLength = RpTransfer.rpSettings.AppSettings.PagesNumberLength
                Case Else
                    ' Other types use MaxTextLen without thousands separators, which gives -1 for
                    ' types it does not size, such as video.
                    MaxSelectOptionLength = MaxTextLen(strDType, False)
            End Select
        End If
		
    End Function
	
    ''' <summary>
    ''' Gives the widest text a value of the d-type can take, or -1 for types with no text width.
    ''' Mid(strDType, 6) skips the four-letter code and the opening bracket, so "numb(8,2)" yields
    ''' the parts "8" and "2)".
    ''' </summary>
    Private Function MaxTextLen(ByRef strDType As String, ByRef blnThSepar As Boolean) As Short
		
        Dim strDTypeParts() As String
        Dim intDecimals As Short
		
        Select Case Left(strDType, 4)
            Case "date", "time"
                MaxTextLen = 10
            Case "dttm"
                MaxTextLen = 20
            Case "nkey"
                MaxTextLen = 12
            Case "numb"
                strDTypeParts = Split(Mid(strDType, 6), ",", 3)
                If blnThSepar Then
                    strDTypeParts(1) = RpTransfer.rpU.SelectOnlyDigits(strDTypeParts(1), False, False, False)
                    ' This counts thousands separators: for 8 digits, (10 - 10 Mod 3) / 3 - 1 = 2,
                    ' as in 12,345,678.
                    intDecimals = (CDbl(strDTypeParts(0)) + 2 - ((CDbl(strDTypeParts(0)) + 2) Mod 3)) / 3 - 1
                    ' Sign, separators, digits, decimal point and decimals: 1 + 2 + 8 + 1 + 2 = 14
                    ' for numb(8,2); the point is counted even with no decimals.
                    MaxTextLen = 1 + intDecimals + CShort(strDTypeParts(0)) + 1 + CShort(strDTypeParts(1))
                Else
                    strDTypeParts(1) = RpTransfer.rpU.SelectOnlyDigits(strDTypeParts(1), False, False, False)
                    ' Without separators, numb(8,2) gives 1 + 8 + 1 + 2 = 12, and numb(8,0) drops
                    ' the point to give 9.
                    MaxTextLen = 1 + CShort(strDTypeParts(0)) + VB.IIf(CShort(strDTypeParts(1)) = 0, 0, 1 + CShort(strDTypeParts(1)))
                End If
            Case "curr"
                strDTypeParts = Split(Mid(strDType, 6), ",", 3)
                If blnThSepar Then
                    intDecimals = (CDbl(strDTypeParts(0)) + 2 - ((CDbl(strDTypeParts(0)) + 2) Mod 3)) / 3 - 1
                    ' Currency adds one more character and the length of what SubstrBetween finds
                    ' between quotes in the third part.
                    MaxTextLen = 1 + intDecimals + CShort(strDTypeParts(0)) + 1 + CShort(strDTypeParts(1)) + 1 + Len(RpTransfer.rpU.SubstrBetween(strDTypeParts(2), "'"))
                Else
                    MaxTextLen = 1 + CShort(strDTypeParts(0)) + 1 + CShort(strDTypeParts(1)) + 1 + Len(RpTransfer.rpU.SubstrBetween(strDTypeParts(2), "'"))
                End If
            Case "char", "varc", "text"
                ' Example: "char(30)" gives Mid "30)", and the text before ")" is 30.
                MaxTextLen = CShort(RpTransfer.rpU.SubstrBefore(Mid(strDType, 6), ")"))
            Case Else 'file, boolean, image, video, unknown
                MaxTextLen = -1
        End Select
		
    End Function
	
	
    ''' <summary>
    ''' Merges semicolon-separated code:value sections. Both inputs are ByRef and lose their spaces
    ''' in the caller too. Example: to-original "A:1;B:2" with formal "B:5;C:3" gives "A:1;B:2;C:3";
    ''' with strModifyByLevels "9" the added section becomes C:9.
    ''' </summary>
    Private Function AddSectionsFrom(ByRef strFormExpr As String, ByRef strToOrigExpr As String, Optional ByRef strModifyByLevels As String = "") As String
		
        Dim strSectionsBef() As String
        Dim i As Short
		
        strToOrigExpr = Replace(Trim(strToOrigExpr), " ", "")
        strFormExpr = Replace(Trim(strFormExpr), " ", "")
        AddSectionsFrom = ""
        ' An empty formal expression returns the to-original one unchanged.
        If strFormExpr = "" Then
            'This case can happen because an attribute goes warning from no-warning. For escample tye pattern-re-word.
            AddSectionsFrom = strToOrigExpr
            Exit Function
        ElseIf strModifyByLevels = "" And (strToOrigExpr = "" Or strFormExpr = "") Then
            'If the modifyByLevels is set, we build the expression from existing and formal instead of to-original and formal
            AddSectionsFrom = strFormExpr
            Exit Function
        End If
        '
        ' Create expression
        If strToOrigExpr <> "" Then
            ' Leading semicolons let the InStr test match a code only at the start of a section,
            ' so that ";B:" is found but a code inside a value is not.
            AddSectionsFrom = ";" & strToOrigExpr
        End If
        strSectionsBef = Split(strFormExpr, ";")
		
        For i = 0 To UBound(strSectionsBef)
            ' A formal section is added only when its code, the text before ":", is not yet
            ' present; the test ignores case.
            If InStr(1, AddSectionsFrom, ";" & RpTransfer.rpU.SubstrBefore(strSectionsBef(i), ":") & ":", CompareMethod.Text) = 0 Then
                If strModifyByLevels <> "" Then
                    AddSectionsFrom = AddSectionsFrom & ";" & RpTransfer.rpU.SubstrBefore(strSectionsBef(i), ":") & ":" & strModifyByLevels
                Else
                    AddSectionsFrom = AddSectionsFrom & ";" & strSectionsBef(i)
                End If
            End If
        Next
        ' Drops the leading semicolon added by the building steps.
        AddSectionsFrom = Mid(AddSectionsFrom, 2)
		
    End Function
	
    Private Function AddEditLevelToSections(ByRef strSegSecs As String, ByRef strSegSecLev As String) As String
        ' This function finds in the strSegSecs string if there is the first code of strSegSecLev
        ' and in this case adds to it the min level if exists
        On Error GoTo AddEditLevelToSectionsError
        ' Any runtime error in the loop jumps to the handler, which returns "".
        Dim strSecrCodLevels() As Short
        Dim earlier() As String
        Dim i As Short
        Dim intMinLev As Short
        Dim strSecCode As String
        Dim strItemLev As String
		
        ' Index 2 of the array ReadSecrecyCodeCMP returns is used both as the code appended here
        ' and as the test value below.
        strSecCode = ReadSecrecyCodeCMP(strSegSecLev)(2)
        earlier = Split(strSegSecs, ";")
        For i = 0 To UBound(earlier)
            ' Appending "::" makes sure a delimiter pair exists, so a section like "A" with no
            ' colon yields an empty level and gets ":" plus strSegSecLev.
            strItemLev = RpTransfer.rpU.SubstrBetween(earlier(i) & "::", ":")
            If strItemLev = "" Then
                earlier(i) = earlier(i) & ":" & strSegSecLev
            Else
                strSecrCodLevels = ReadSecrecyCodeCMP(strItemLev)
                ' A section that has a level gets the code appended after a comma only when index
                ' 2 of its own parsed level is zero.
                If strSecrCodLevels(2) = 0 Then earlier(i) = earlier(i) & "," & strSecCode
            End If
        Next i
        AddEditLevelToSections = Join(earlier, ";")
        Exit Function
AddEditLevelToSectionsError: 
        AddEditLevelToSections = ""
        ' The error is cleared so it does not outlive this function after "" is returned.
        Err.Clear()
    End Function
End Class
