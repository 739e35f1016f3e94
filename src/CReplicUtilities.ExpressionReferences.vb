' Recovers XPath-style references from expression text and builds MSXML DOM content, mostly XSLT
' elements. GetActualReference is the entry point for the text side: GetSingleReference collects
' the '/'-separated path ending at a 1-based cursor position, measuring each step with
' GetRefSubstepLen and GetActualQName. RefPreviousType then classifies what stands before that
' path so that brace blocks, instruction prefixes or join operands can be prepended. Positions are
' Mid indices where 0 means before the first character, and SkipSpacesBack keeps them on non-space
' text. Option Compare Text makes every string comparison here case-insensitive, so ' join' and
' 'bound' match in any letter case.
Option Compare Text

Partial Friend Class CReplicUtilities
    ''' <summary>
    ''' Returns the run of name characters around position intPositionIndex. Unless blnFirstPartOnly
    ''' is set, characters after the position are appended first, then characters from the position
    ''' back to the start are prepended. A colon is kept only where IsItNmspMeaningColon accepts it,
    ''' so a '::' separator ends the name. A '$' ends the backward scan and is prepended only when
    ''' blnVarPossb is set.
    ''' </summary>
    Public Function GetActualQName(ByRef strExpression As String, ByVal intPositionIndex As Short, Optional ByRef blnFirstPartOnly As Boolean = False, Optional ByRef blnDashIsValid As Boolean = False, Optional ByRef blnVarPossb As Boolean = False) As String
        Dim strQName As String
        Dim strNextChar As String
        Dim intLength As Short
        Dim intStart As Short
        Dim intStop As Short
        Dim intIncr As Short
        Dim intScan As Short
        '
        strQName = ""

        GetActualQName = ""
        intLength = Len(strExpression)
        If intLength = 0 Then Exit Function
        ' 
        If intPositionIndex < 0 Then intPositionIndex = 0
        If Not blnFirstPartOnly Then
            intStart = intPositionIndex + 1
            intStop = intLength
            intIncr = 1
            ' 
            For intScan = intStart To intStop Step intIncr
                strNextChar = Mid(strExpression, intScan, 1)
                If strNextChar = ":" Then
                    ' testing, if it is not '::' 
                    If Not IsItNmspMeaningColon(strExpression, intScan, blnDashIsValid) Then
                        Exit For
                    End If
                ElseIf Not IsItQNameChar(strNextChar, 0, blnDashIsValid, False, False) Then
                    Exit For
                End If
                strQName &= strNextChar
            Next intScan
        End If
        ' 
        intStart = intPositionIndex
        ' The backward scan starts on the position itself while the forward scan started one after
        ' it, so no character is taken twice.
        intStop = 1
        intIncr = -1
        ' 
        For intScan = intStart To intStop Step intIncr
            strNextChar = Mid(strExpression, intScan, 1)
            If strNextChar = "$" Then
                If blnVarPossb Then strQName = strNextChar & strQName
                ' 
                Exit For
            ElseIf strNextChar = ":" Then
                ' testing, if it is not '::' 
                If Not IsItNmspMeaningColon(strExpression, intScan, blnDashIsValid) Then
                    Exit For
                End If
            ElseIf Not IsItQNameChar(strNextChar, 0, blnDashIsValid, False, False) Then
                Exit For
            End If
            strQName = strNextChar & strQName
        Next intScan
        GetActualQName = strQName
    End Function
    ' whether the colon as the char with index intColonPos is not :: 
    Public Function IsItNmspMeaningColon(ByRef strExpression As String, ByVal intColonPos As Short, Optional ByRef blnDashIsValid As Boolean = False) As Boolean
        Dim strSymbol As String
        Dim intPos As Short
        '
        If Len(strExpression) <= intColonPos Or intColonPos < 3 Then
            Exit Function
        End If
        '
        If Not (Mid(strExpression, intColonPos, 1) = ":") Then
            Exit Function
        ElseIf Not IsItQNameChar(Mid(strExpression, intColonPos + 1, 1), 0, blnDashIsValid, False, False) Then
            Exit Function
        ElseIf Not IsItQNameChar(Mid(strExpression, intColonPos - 1, 1), 0, blnDashIsValid, False, False) Then
            Exit Function
        End If
        ' 
        For intPos = intColonPos - 1 To 1 Step -1
            strSymbol = Mid(strExpression, intPos, 1)
            If strSymbol = "/" Then
                IsItNmspMeaningColon = True
                Exit For
            ElseIf strSymbol = "@" Then
                ' @
            ElseIf Not IsItQNameChar(strSymbol, 0, blnDashIsValid, False, False) Then
                Exit For
            End If
        Next intPos
    End Function
    ' take the expression string and index position inside and return the location path end point string 
    Public Function GetActualReference(ByRef strExpression As String,
             ByVal intPosIndex As Short, Optional ByRef blnIncludeActualStep As Boolean = False,
             Optional ByRef strPartName As String = "") As String
        Dim strScanned As String
        Dim intOrigLen As Short
        '
        GetActualReference = ""
        strScanned = GetSingleReference(strExpression, intPosIndex, blnIncludeActualStep, intOrigLen)
        If strScanned = "" Then
            Exit Function
        End If
        ' GetSingleReference sets intOrigLen through its ByRef optional, moving the position to
        ' just before the path, the dropped current step included; it stays 0 when that function
        ' leaves through its early exit.
        intPosIndex -= intOrigLen
        GetActualReference = strScanned
        Dim blnBraceStart As Boolean
        Dim strPrevTyp As String
        strPrevTyp = RefPreviousType(strExpression, intPosIndex, strPartName)
        While strPrevTyp <> ""
            strScanned = ""
            blnBraceStart = False
            Select Case strPrevTyp
                Case "brace"
                    ' Characters are collected backward up to and including the first '{' found;
                    ' nested braces are not counted.
                    While intPosIndex > 0 And Not blnBraceStart
                        If Mid(strExpression, intPosIndex, 1) = "{" Then
                            blnBraceStart = True
                        End If
                        strScanned = Mid(strExpression, intPosIndex, 1) & strScanned
                        intPosIndex -= 1
                    End While
                    If Not blnBraceStart Then	' if it is not written good
                        GetActualReference = ""
                        Exit While
                    End If
                    GetActualReference = strScanned & GetActualReference
                    ' After a brace block only an instruction prefix may follow; anything else, a
                    ' join included, ends the loop with the braces kept.
                    strPrevTyp = RefPreviousType(strExpression, intPosIndex)
                    If strPrevTyp <> "instruction" Then Exit While
                Case "instruction"
                    ' The first skip lands on the colon RefPreviousType found, minus 1 steps past
                    ' it, and the second skip lands on the last character of the instruction name.
                    intPosIndex = SkipSpacesBack(strExpression, intPosIndex) - 1
                    intPosIndex = SkipSpacesBack(strExpression, intPosIndex)
                    strScanned = GetActualQName(strExpression, intPosIndex, False, False, False)
                    ' After subtracting the name length the position is just before the name,
                    ' where a ':' is required unless the start was reached.
                    intPosIndex -= Len(strScanned)
                    intPosIndex = SkipSpacesBack(strExpression, intPosIndex)
                    If intPosIndex > 0 Then
                        If Mid(strExpression, intPosIndex, 1) = ":" Then   ' cannot be '::' due the previous cycles
                        Else
                            GetActualReference = ""
                            Exit While
                        End If
                    End If
                    intPosIndex = SkipSpacesBack(strExpression, intPosIndex - 1)
                    ' A name 'bound' in any letter case before the second colon replaces the
                    ' instruction name with the literal '[bound]', giving ':[bound]:' plus the
                    ' reference.
                    If GetActualQName(strExpression, intPosIndex, False, False, False) = "bound" Then
                        strScanned = "[bound]"
                    End If
                    GetActualReference = ":" & strScanned & ":" & GetActualReference
                    ' An instruction prefix always ends the walk.
                    Exit While
                Case "join"
                    intPosIndex = SkipSpacesBack(strExpression, intPosIndex)
                    ' In 'a/b join /c' the 'n' is at 8; minus 4 lands on the space at 4 and the
                    ' next skip reaches 'b' at 3.
                    intPosIndex -= 4    ' 4  by ... | not by "join" | due the need when GetSingleReference is used within the function GetRefSubstepLen
                    intPosIndex = SkipSpacesBack(strExpression, intPosIndex)
                    ' The step under the position is included here, and the length of the returned
                    ' text, not intOrigLen, moves the position left.
                    strScanned = GetSingleReference(strExpression, intPosIndex, True)
                    intPosIndex -= Len(strScanned)
                    ' If versa is only slash 
                    If strScanned = "" Or strScanned = "/" Then
                        GetActualReference = ""
                        Exit While
                    End If
                    GetActualReference = strScanned & " join " & GetActualReference
                    strPrevTyp = RefPreviousType(strExpression, intPosIndex)
            End Select
        End While
    End Function
    ''' <summary>
    ''' Returns the nearest non-space position at or before intPosIndex, or 0 when only spaces
    ''' remain or the index is not positive; for 'ab  ' and index 4 it returns 2. Only the space
    ''' character is skipped.
    ''' </summary>
    Public Function SkipSpacesBack(ByRef strExpression As String, ByVal intPosIndex As Short) As Short
        SkipSpacesBack = intPosIndex
        If SkipSpacesBack <= 0 Then
            SkipSpacesBack = 0
            Exit Function
        End If
        Do While SkipSpacesBack > 0
            If Mid(strExpression, SkipSpacesBack, 1) = " " Then
                SkipSpacesBack -= 1
            Else
                Exit Do
            End If
        Loop
        If SkipSpacesBack < 0 Then SkipSpacesBack = 0
    End Function
    ''' <summary>
    ''' Walks left over name characters and returns the position just before the name, 0 when the
    ''' name starts at the first character, so the name begins at the returned value plus 1.
    ''' </summary>
    Public Function GetStartQNamePosition(ByRef strExpression As String, ByVal intPosIndex As Short, Optional ByRef blnIsDashValid As Boolean = False) As Short
        GetStartQNamePosition = intPosIndex
        If GetStartQNamePosition <= 0 Then
            GetStartQNamePosition = 0
            Exit Function
        End If
        Do While GetStartQNamePosition > 0
            If IsItQNameChar(Mid(strExpression, GetStartQNamePosition, 1), 0, blnIsDashValid, False, False) Then
                GetStartQNamePosition -= 1
            Else
                Exit Do
            End If
        Loop
        If GetStartQNamePosition < 0 Then GetStartQNamePosition = 0
    End Function
    ''    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''    '  HERE ARE THE PRIVATE FUNCTIONS AND SUBs BELOW  ''
    ''    '''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''
    Private Function RefPreviousType(ByRef strExpression As String, ByVal intPosIndex As Short, Optional ByRef strPartName As String = "") As String
        Dim strLett As String
        Dim intPos As Short
        '
        RefPreviousType = ""
        intPosIndex = SkipSpacesBack(strExpression, intPosIndex)
        If intPosIndex <= 0 Then Exit Function
        ' 
        strLett = Mid(strExpression, intPosIndex, 1)
        Select Case strLett
            Case "n"
                ' The space before 'join' is required, so at least five characters must be
                ' available.
                If intPosIndex < 5 Then Exit Function
                If Mid(strExpression, intPosIndex - 4, 5) = " join" Then RefPreviousType = "join"
            Case ":"
                ' When the text just before the colon equals strPartName, the colon belongs to
                ' that part and no type is reported, which stops the loop in GetActualReference.
                If Not strPartName = "" Then
                    ' get the colon start  
                    intPos = SkipSpacesBack(strExpression, intPosIndex) - Len(strPartName)
                    If intPos > 0 Then
                        If Mid(strExpression, intPos, Len(strPartName)) = strPartName Then Exit Function
                    End If
                End If
                RefPreviousType = "instruction"
            Case "}"
                RefPreviousType = "brace"
        End Select
    End Function
    ''' <summary>
    ''' Returns the location path ending at the position, built right to left from steps measured by
    ''' GetRefSubstepLen, and reports its span through intOrigLen. Without blnIncludeActualStep the
    ''' name under the position is scanned but dropped, so the result starts with the '/' before it.
    ''' </summary>
    Private Function GetSingleReference(ByRef strExpression As String, ByVal intPositionIndex As Short, Optional ByRef blnIncludeActualStep As Boolean = False, Optional ByRef intOrigLen As Short = 0) As String
        Dim strQName As String
        Dim strNextChar As String
        Dim intLength As Short
        Dim intStart As Short
        Dim intStop As Short
        Dim intIncr As Short
        Dim intScan As Short
        Dim intInitPos As Short
        '
        GetSingleReference = ""
        strQName = ""
        ' 
        intLength = Len(strExpression)
        If intLength = 0 Then
            Exit Function
        End If
        ' 
        If intPositionIndex < 0 Then intPositionIndex = 0
        ' intInitPos follows the backward scan and ends on the character that stopped it, or on 1
        ' when the scan ran to the start.
        intInitPos = intPositionIndex
        ' 
        If blnIncludeActualStep Then
            intStart = intPositionIndex + 1
            intStop = intLength
            intIncr = 1
            For intScan = intStart To intStop Step intIncr
                strNextChar = Mid(strExpression, intScan, 1)
                If strNextChar = ":" Then
                    ' testing, if it is not '::' 
                    If Not RpTransfer.rpU.IsItNmspMeaningColon(strExpression, intScan, True) Then
                        Exit For
                    End If
                ElseIf Not IsItQNameChar(strNextChar, 0, False, False, False) Then
                    Exit For
                End If
                strQName &= strNextChar
            Next intScan
        End If
        ' 
        intStart = intPositionIndex
        intStop = 1
        intIncr = -1
        ' 
        For intScan = intStart To intStop Step intIncr
            strNextChar = Mid(strExpression, intScan, 1)
            intInitPos = intScan
            If strNextChar = ":" Then
                ' testing, if it is not '::' 
                If Not RpTransfer.rpU.IsItNmspMeaningColon(strExpression, intScan, True) Then
                    Exit For
                End If
            ElseIf Not IsItQNameChar(strNextChar, 0, False, False, False) Then
                Exit For
            End If
            strQName = strNextChar & strQName
        Next intScan
        If Not blnIncludeActualStep Then strQName = "" ' the first step, that is already complet.
        ' 
        ' searching shout get the path step separators, that are slashes, the others (e.g., space) should be rejected 
        strNextChar = Mid(strExpression, intInitPos, 1)
        ' The stopping character must be the step separator '/'; a space or any other character
        ' makes the result empty.
        If Not (strNextChar = "/") Then
            strQName = ""
            Exit Function
        End If
        strQName = "/" & strQName	' the initial / that it replaced from the previous path step
        intInitPos -= 1	' from the slash but on previous position 
        ' 
        Dim intStepLength As Short	'checking for the possible of the step speciallities
        intStepLength = GetRefSubstepLen(strExpression, intInitPos)
        ' 
        Do While intStepLength > 0
            strQName = Mid(strExpression, intInitPos - intStepLength + 1, intStepLength) & strQName
            intInitPos -= intStepLength
            ' The position only drops below zero when a step is longer than its position; the text
            ' is then returned at once and intOrigLen is left unchanged.
            If intInitPos < 0 Then
                GetSingleReference = strQName
                Exit Function
            End If
            ' 
            intStepLength = 0
            If intInitPos > 0 Then	' search any path whether is there after the next slash 
                If Mid(strExpression, intInitPos, 1) = "/" Then
                    ' previous /x/../
                    strQName = "/" & strQName
                    intInitPos -= 1
                    ' 
                    intStepLength = GetRefSubstepLen(strExpression, intInitPos)
                End If
            End If
        Loop
        '
        intOrigLen = intPositionIndex - intInitPos
        GetSingleReference = strQName
    End Function
    '
    Private Function GetRefSubstepLen(ByRef strExpress As String, ByRef intIdxPos As Short) As Short
        Dim strTest As String
        '
        If intIdxPos <= 0 Then Exit Function
        ' Only the characters at and before the position are taken.
        strTest = GetActualQName(strExpress, intIdxPos, True)
        ' A run-time error after this point, such as a Mid start of 0 when a name begins at
        ' position 1, jumps to NextStep and returns 0.
        On Error GoTo NextStep
        If strTest <> "" Then	' checking for the QName name spaces variations
            If Mid(strExpress, intIdxPos - Len(strTest), 1) = "/" Then GetRefSubstepLen = Len(strTest)
        Else
            If intIdxPos > 1 Then
                If Mid(strExpress, intIdxPos, 1) = "-" And Mid(strExpress, intIdxPos - 1, 1) = "/" Then	' checking for specifying of the path relative from the parent
                    GetRefSubstepLen = 1
                    Exit Function
                End If
            End If
            If intIdxPos > 1 Then
                If Mid(strExpress, intIdxPos - 1, 2) = ".." Then	' checking for specifying of the path from the parent
                    GetRefSubstepLen = 2
                    Exit Function
                End If
            End If
            If intIdxPos > 0 Then
                If (Mid(strExpress, intIdxPos, 1) = ".") Then	' checking for specifying of the path from the current node
                    GetRefSubstepLen = 1
                    Exit Function
                End If
            End If
            If (Mid(strExpress, intIdxPos, 1) = ".") Then ' checking for specifying of the path from the current node
                GetRefSubstepLen = 1
            End If
        End If
NextStep:
    End Function
    ''' <summary>
    ''' True only when the reference is non-empty, the element exists and selectSingleNode,
    ''' evaluating the reference as XPath relative to the element, finds a node; the jumps to
    ''' NextStep leave the default False.
    ''' </summary>
    Public Function HasReferedNode(ByRef objElement As MSXML2.IXMLDOMElement, ByRef strReference As String) As Boolean
        If strReference = "" Then Exit Function
        If objElement Is Nothing Then GoTo NextStep
        ' 
        If objElement.selectSingleNode(strReference) Is Nothing Then GoTo NextStep
        '
        HasReferedNode = True
NextStep:
    End Function
    ''' <summary>
    ''' Removes every '&gt;', '&lt;' and apostrophe and leaves all other characters, so
    ''' "a&lt;'b'&gt;" becomes 'ab'.
    ''' </summary>
    Public Function RemoveXMLDeniedChars(ByRef strExpress As String) As String
        Dim strResult As String
        '
        strResult = Replace(strExpress, ">", "")
        strResult = Replace(strResult, "<", "")
        strResult = Replace(strResult, "'", "")
        RemoveXMLDeniedChars = strResult
    End Function
    Public Function GetSpaces(ByRef intCount As Short) As String
        Dim intIdx As Short
        '
        GetSpaces = ""
        If intCount < 1 Then
            Exit Function
        End If
        ' One block of ten spaces is added per step, count divided by ten plus one blocks; for 25
        ' the index takes 0, 10 and 20, giving 30 spaces that Left cuts to 25.
        For intIdx = 0 To intCount Step 10
            GetSpaces = GetSpaces & "          "
        Next intIdx
        GetSpaces = Left(GetSpaces, intCount)
    End Function
    ' 
    Public Sub RefreshSubFolderList(ByRef objList As ListBox, ByVal strFolder As String,
                Optional ByRef blnSetOrigPosition As Boolean = False)
        Dim strFirstDir As String
        Dim intPos As Short
        '
        intPos = objList.SelectedIndex
        objList.Items.Clear()
        strFirstDir = MyDir(strFolder & "\*", FileAttribute.Directory)
        While Not (strFirstDir = "")
            ' Entries whose name contains '.' are skipped, which also drops '.' and '..'.
            If InStr(1, strFirstDir, ".") = 0 Then
                objList.Items.Add(strFirstDir)
            End If
            strFirstDir = Dir()
        End While
        ' No prior selection (-1) becomes 0; when restoring, an index past the new list is clamped
        ' to the last item, and an empty list gives -1, which clears the selection.
        If intPos < 0 Then intPos = 0
        If blnSetOrigPosition Then
            If intPos >= objList.Items.Count Then
                objList.SelectedIndex = objList.Items.Count - 1
                intPos = objList.Items.Count - 1
            Else
                objList.SelectedIndex = intPos
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets the attribute when the value is non-empty. An empty value, or 'false' in any case with
    ''' blnIgnoreFalse, removes an existing attribute unless blnNotRemoveEmpty keeps it. A positive
    ''' lngSkipOnNoneZeroValue skips everything; zero or negative does not.
    ''' </summary>
    Public Sub SetFullAttribute(ByRef objElem As MSXML2.IXMLDOMElement, ByRef strName As String, ByRef strValue As String,
                Optional ByRef blnIgnoreFalse As Boolean = False, Optional ByRef blnNotRemoveEmpty As Boolean = False,
                Optional lngSkipOnNoneZeroValue As Long = 0)
        If objElem Is Nothing Then Exit Sub
        If lngSkipOnNoneZeroValue > 0 Then Exit Sub
        If strValue = "" Or (LCase(strValue) = "false" And blnIgnoreFalse) Then
            ' The DBNull test detects a missing attribute, so removeAttribute only runs for one
            ' that is present.
            If Not IsDBNull(objElem.getAttribute(strName)) And Not blnNotRemoveEmpty Then
                objElem.removeAttribute(strName)
            End If
        Else
            objElem.setAttribute(strName, strValue)
        End If
    End Sub
    Public Sub SetNoneEmptyAttribute(ByRef objElem As MSXML2.IXMLDOMElement, ByRef strName As String,
                                     ByRef strValue As String, Optional ByRef blnIgnoreFalse As Boolean = False,
                             Optional ByRef blnNotRemoveEmpty As Boolean = False)
        ' The skip value stays at its default 0, so this call is never skipped.
        SetFullAttribute(objElem, strName, strValue, blnIgnoreFalse, blnNotRemoveEmpty)
    End Sub
    ''' <summary>
    ''' Creates an xsl:variable child with the given name and optional select. With
    ''' blnCheckNameDuplicity an existing variable or param child of that name is reused, and its
    ''' select is overwritten only when strSelect is non-empty. Nothing is returned when no element
    ''' is found or inserted.
    ''' </summary>
    Public Function InsertXSLVariable(ByRef objIntoElem As MSXML2.IXMLDOMElement, ByRef strName As String,
                                      Optional ByRef strSelect As String = "",
                 Optional ByRef blnCheckNameDuplicity As Boolean = False,
                             Optional ByRef blnAsFirstChild As Boolean = False) As MSXML2.IXMLDOMElement
        If blnCheckNameDuplicity Then
            If objIntoElem Is Nothing Then Exit Function
            ' The name sits between single quotes in the predicate, and local-name() makes the
            ' match independent of the prefix.
            InsertXSLVariable = objIntoElem.selectSingleNode("*[@name='" & strName & "' and (local-name()='variable' or local-name()='param')]")
            If InsertXSLVariable Is Nothing Then
                InsertXSLVariable = InsertElm(objIntoElem, "xsl:variable", blnAsFirstChild, Nothing, "", False)
            End If
        Else
            InsertXSLVariable = InsertElm(objIntoElem, "xsl:variable", blnAsFirstChild, Nothing, "", False)
        End If
        If InsertXSLVariable Is Nothing Then Exit Function
        ' 
        InsertXSLVariable.setAttribute("name", strName)
        If strSelect <> "" Then InsertXSLVariable.setAttribute("select", strSelect)
    End Function
    ''' <summary>
    ''' Walks the reference step by step from objStartElm, creating each missing step with
    ''' InsertElm, and returns the last element reached. For 'a/../b' it finds or adds 'a', returns
    ''' to the start element, then finds or adds 'b' there. Empty and '.' steps are skipped, so a
    ''' leading or doubled '/' changes nothing.
    ''' </summary>
    Public Function ReplicBranchBy(ByRef strRefernce As String, ByRef objStartElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        Dim strQName As String
        Dim arrStr() As String
        Dim intIdx As Short
        '
        ReplicBranchBy = Nothing
        ' 
        If IsDBNull(objStartElm) Or (objStartElm Is Nothing) Then Exit Function
        ' 
        ReplicBranchBy = objStartElm
        If strRefernce = "" Then
            Exit Function
        End If
        ' 
        arrStr = Split(strRefernce, "/")
        For intIdx = 0 To UBound(arrStr)
            ' The trimmed text is only used for the empty, '.' and '..' tests; selection and
            ' creation use the untrimmed step.
            strQName = Trim(arrStr(intIdx))
            If strQName = "" Or strQName = "." Then
                ' nothing
            ElseIf strQName = ".." Then
                ReplicBranchBy = ReplicBranchBy.parentNode
            ElseIf ReplicBranchBy.selectSingleNode(arrStr(intIdx)) Is Nothing Then
                ReplicBranchBy = InsertElm(ReplicBranchBy, arrStr(intIdx), False, Nothing, "", False)
                ' nothing found
                If ReplicBranchBy Is Nothing Then
                    Exit Function
                End If
            Else
                ReplicBranchBy = ReplicBranchBy.selectSingleNode(arrStr(intIdx))
            End If
        Next intIdx
    End Function
    ''' <summary>
    ''' Returns the new xsl:call-template named strName. Each optional parameter is added through
    ''' InsertXSLWithParam only when its name is non-empty, the first before the second, with its
    ''' own text-node flag.
    ''' </summary>
    Public Function InsertXSLCallTemplate(ByRef objIntoElem As MSXML2.IXMLDOMElement, ByRef strName As String,
                       Optional ByRef strPar1Nm As String = "", Optional ByRef strPar1Select As String = "",
                               Optional ByRef strPar2Nm As String = "", Optional ByRef strPar2Select As String = "",
                       Optional ByRef blnAsFirstChild As Boolean = False,
                           Optional ByRef blnPar1AsTxtNode As Boolean = False, Optional ByRef blnPar2AsTxtNode As Boolean = False) As MSXML2.IXMLDOMElement
        Dim objElement As MSXML2.IXMLDOMElement

        InsertXSLCallTemplate = Nothing
        If objIntoElem Is Nothing Then
            Exit Function
        End If
        ' Inserting the element call-template 
        objElement = InsertElm(objIntoElem, "xsl:call-template", blnAsFirstChild, Nothing, "", False)
        SetAttribute(objElement, "name", strName, "")
        InsertXSLCallTemplate = objElement
        If strPar1Nm <> "" Then
            InsertXSLWithParam(objElement, strPar1Nm, strPar1Select, False, blnPar1AsTxtNode)
        End If
        If strPar2Nm <> "" Then
            InsertXSLWithParam(objElement, strPar2Nm, strPar2Select, False, blnPar2AsTxtNode)
        End If
    End Function
    ''' <summary>
    ''' Returns the new xsl:when, not the xsl:choose that holds it; its parentNode reaches the
    ''' choose for more branches. The test attribute and when text are set only when non-empty, and
    ''' blnAddOtherwise adds an xsl:otherwise after the when.
    ''' </summary>
    Public Function InsertXSLChooseAndWhen(ByRef objIntoElem As MSXML2.IXMLDOMElement,
        ByRef strTest As String, Optional ByRef blnAddOtherwise As Boolean = False,
        Optional ByRef blnAsFirstChild As Boolean = False, Optional strWhenText As String = "",
        Optional strOthwText As String = "") As MSXML2.IXMLDOMElement
        Dim objChoose As MSXML2.IXMLDOMElement

        objChoose = InsertElm(objIntoElem, "xsl:choose", blnAsFirstChild, Nothing, "", False)
        InsertXSLChooseAndWhen = InsertElm(objChoose, "xsl:when", False, Nothing, "", False)
        If strWhenText <> "" Then
            InsertXSLChooseAndWhen.text = strWhenText
        End If
        ' 
        If strTest <> "" Then SetAttribute(InsertXSLChooseAndWhen, "test", strTest, "")
        If blnAddOtherwise Then
            If strOthwText <> "" Then
                InsertElm(objChoose, "xsl:otherwise", False, Nothing, "", False).text = strOthwText
            Else
                InsertElm(objChoose, "xsl:otherwise", False, Nothing, "", False)
            End If
        End If
    End Function
    Public Function InsertXSLOtherwise(ByRef objChooseElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        ' XSLT requires xsl:otherwise after every xsl:when, so this is called once the when
        ' branches are in place; it is inserted with InsertElm's first-child flag off.
        InsertXSLOtherwise = InsertElm(objChooseElm, "xsl:otherwise", False, Nothing, "", False)
    End Function
End Class
