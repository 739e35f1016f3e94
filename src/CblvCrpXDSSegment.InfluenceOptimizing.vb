' Builds parts of the generated page script and layout sizes for one segment element held in
' mobjSegmElm. It shortens semicolon-separated lists of slash-separated relative references, reads
' repeat counts from the Repeat text, estimates field and label widths from settings, and returns
' JavaScript lines that construct count, select and specify objects. Reference walks use MSXML2
' relative XPath starting at the segment element. Option Compare Text makes every = comparison and
' each two-argument InStr here case-insensitive, so "..", "count::" and "txf" match in any letter
' case.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Collections.Generic

Partial Friend Class CblvCrpXDSSegment


    ''' <summary>
    ''' Cuts each path in the list so that it stops just before the first named step that has no
    ''' matching child, or whose element rXdU.IsSegmentRepeatable accepts. For example, "../a/b"
    ''' where a is repeatable becomes "..". The list passed in is read but not changed.
    ''' </summary>
    Private Function RepeatInflOptimalizing(ByRef strExpresList As String) As String
        Dim objAEVarElm As MSXML2.IXMLDOMElement
        Dim strRefPath() As String
        Dim strResultRef As String
        Dim strOneRefPath As String
        Dim intPos As Short
        Dim intLoops As Short
        Dim strPreviousPath() As String
        Dim strResultPreviousPath As String
        Dim strOnePreviousPath As String

        'It will optimalize list of speceficators used in Repeat Influence attribute
        strPreviousPath = VB.Split(strExpresList, ";")
        ' Each path starts again from the segment element, so every path is resolved relative to
        ' the same point.
        For intLoops = 0 To UBound(strPreviousPath)
            objAEVarElm = mobjSegmElm
            strRefPath = VB.Split(strPreviousPath(intLoops), "/")
            strPreviousPath(intLoops) = ""
            strResultPreviousPath = ""
            For intPos = 0 To UBound(strRefPath)
                strOneRefPath = strRefPath(intPos)
                ' "." and ".." are passed to XPath as given and are kept even when no named step
                ' follows them.
                If strOneRefPath = ".." Or strOneRefPath = "." Then
                    objAEVarElm = objAEVarElm.selectSingleNode(strOneRefPath)
                Else
                    ' Named steps match any child element whose name attribute equals the step.
                    ' Leaving the loop here keeps only the prefix built so far.
                    objAEVarElm = objAEVarElm.selectSingleNode("./*[@name='" & strOneRefPath & "']")
                    If objAEVarElm Is Nothing Then
                        Exit For
                    End If
                    If rXdU.IsSegmentRepeatable(objAEVarElm) Then
                        Exit For
                    End If
                End If
                ' The separator is empty before the first step and "/" after it, so no leading
                ' slash appears.
                strPreviousPath(intLoops) = strPreviousPath(intLoops) & strResultPreviousPath & strOneRefPath
                strResultPreviousPath = "/"
            Next
        Next
        ' The result has as many entries as the input, and truncated paths can be empty.
        RepeatInflOptimalizing = VB.Join(strPreviousPath, ";")
    End Function

    ''' <summary>
    ''' Merges duplicate or nested references. A list that is empty or has one entry comes back
    ''' unchanged. With intCutEndRef above 0, the last intCutEndRef steps of each path are dropped
    ''' first, and only exact duplicates are merged. Otherwise a path can also be replaced by a more
    ''' general one. An entry is kept, and its later matches removed, once it has at least
    ''' intMinRefToJoin matches. "~" marks an entry already absorbed by an earlier one, and "" marks
    ''' one already removed.
    ''' </summary>
    Private Function GeneralInflOptimalizing(ByRef strExpresList As String, ByRef intCutEndRef As Short, ByRef intMinRefToJoin As Short) As String
        Dim strResult As String
        Dim blnInListOnlySingleSpec As Boolean

        blnInListOnlySingleSpec = (Replace(Replace(Replace(strExpresList, ".", ""), "/", ""), ";", "") = "")
        strResult = ""
        If strExpresList = "" Then
        Else
            Dim strRefPath() As String
            Dim strResultRef As String
            Dim strOneRefPath As String
            Dim strARefPath() As String
            Dim intPosA As Short
            Dim intPos As Short
            Dim intLoopsA As Short
            Dim intLoops As Short
            Dim blnSyncedByMe As Boolean
            Dim strPreviousPath() As String
            Dim strResultPreviousPath As String
            Dim strOnePreviousPath As String
            Dim strActualPath() As String
            Dim intBackRef As Short
            Dim intMatchCount As Short
            Dim intSlashRef As Short
            Dim intParentRef As Short
            Dim intNoParentRef As Short
            Dim intActParentRef As Short
            Dim intActNoParentRef As Short

            strPreviousPath = VB.Split(strExpresList, ";")
            strActualPath = VB.Split(strExpresList, ";")
            ' One entry means there is nothing to merge it with.
            If UBound(strPreviousPath) = 0 Then
                strResult = strExpresList
            Else
                'It will optimalize list of general influences used in RepeatInfluence attribute
                If intCutEndRef > 0 Then
                    'to cut last #intCutEndRef segments from global references
                    For intLoops = 0 To UBound(strPreviousPath)
                        strRefPath = VB.Split(strPreviousPath(intLoops), "/")
                        strPreviousPath(intLoops) = ""
                        strResultPreviousPath = ""
                        For intPos = 0 To UBound(strRefPath)
                            ' Trailing steps are cut until the first one that is not "..". For
                            ' example, "../../a/b" with a cut of 1 gives "../../a", and with a cut
                            ' of 2 gives "../..".
                            If intPos > (UBound(strRefPath) - intCutEndRef) And strRefPath(intPos) <> ".." Then
                                Exit For
                            End If
                            strPreviousPath(intLoops) = strPreviousPath(intLoops) & strResultPreviousPath & strRefPath(intPos)
                            strResultPreviousPath = "/"
                        Next
                    Next
                End If
                For intLoops = 0 To UBound(strPreviousPath)
                    ' Entries already absorbed ("~") or removed ("") take no part in further
                    ' matching.
                    If strPreviousPath(intLoops) <> "" And strPreviousPath(intLoops) <> "~" Then
                        intBackRef = 0
                        blnSyncedByMe = False
                        strRefPath = VB.Split(strPreviousPath(intLoops), "/")
                        intParentRef = 0
                        intNoParentRef = 0
                        ' The number of ".." steps minus the number of named steps measures how
                        ' general a path is. For example, ".." scores 1 and "../a" scores 0.
                        For intPos = 0 To UBound(strRefPath)
                            If strRefPath(intPos) = ".." Then
                                intParentRef = intParentRef + 1
                            Else
                                intNoParentRef = intNoParentRef + 1
                            End If
                        Next
                        For intPosA = (intLoops + 1) To UBound(strPreviousPath)
                            ' An exact later duplicate counts one match toward intMinRefToJoin.
                            If strPreviousPath(intLoops) = strPreviousPath(intPosA) And strPreviousPath(intPosA) <> "~" Then
                                intBackRef = intBackRef + 1
                            ElseIf intCutEndRef = 0 And (strPreviousPath(intPosA) <> "~") Then
                                strARefPath = VB.Split(strPreviousPath(intPosA), "/")
                                intActParentRef = 0
                                intActNoParentRef = 0
                                For intPos = 0 To UBound(strARefPath)
                                    If strARefPath(intPos) = ".." Then
                                        intActParentRef = intActParentRef + 1
                                    Else
                                        intActNoParentRef = intActNoParentRef + 1
                                    End If
                                Next
                                ' The later path is more general. The current entry takes it over
                                ' only if the later path climbs at least as far and is either all
                                ' ".." or a "/"-bounded prefix of the current path.
                                If intActParentRef - intActNoParentRef > intParentRef - intNoParentRef Then
                                    If intActParentRef >= intParentRef And (intActNoParentRef = 0 Or VB.Left(strPreviousPath(intLoops), Len(strPreviousPath(intPosA)) + 1) = strPreviousPath(intPosA) & "/") Then
                                        strPreviousPath(intLoops) = strPreviousPath(intPosA)
                                        intParentRef = intActParentRef
                                        intNoParentRef = intActNoParentRef
                                        strPreviousPath(intPosA) = "~"
                                        blnSyncedByMe = True
                                        intBackRef = intBackRef + 1
                                        ' After a takeover the scan restarts from the entry after
                                        ' intLoops, so later paths are compared again against the
                                        ' new, more general path.
                                        intPosA = intLoops
                                    End If
                                ElseIf intActParentRef - intActNoParentRef < intParentRef - intNoParentRef Then
                                    ' The later path is more specific and lies under the current
                                    ' one. Setting intBackRef to intMinRefToJoin forces the join
                                    ' test below to pass.
                                    If intParentRef >= intActParentRef And (intNoParentRef = 0 Or VB.Left(strPreviousPath(intPosA), Len(strPreviousPath(intLoops)) + 1) = strPreviousPath(intLoops) & "/") Then
                                        intBackRef = intMinRefToJoin
                                        strPreviousPath(intPosA) = "~"
                                        blnSyncedByMe = True
                                        intBackRef = intBackRef + 1
                                    End If
                                End If
                            End If
                        Next
                        ' Joined: the kept entry takes its possibly generalized text, and every
                        ' later duplicate or absorbed entry is blanked in both arrays.
                        If intBackRef >= intMinRefToJoin Then
                            strActualPath(intLoops) = strPreviousPath(intLoops)
                            For intPosA = (intLoops + 1) To UBound(strPreviousPath)
                                If strPreviousPath(intLoops) = strPreviousPath(intPosA) Or strPreviousPath(intPosA) = "~" Then
                                    strActualPath(intPosA) = ""
                                    strPreviousPath(intPosA) = ""
                                End If
                            Next
                        ElseIf blnSyncedByMe Then
                            ' Not joined: absorbed entries are freed from matching, but
                            ' strActualPath keeps their original text, so they still appear in the
                            ' result.
                            For intPosA = (intLoops + 1) To UBound(strPreviousPath)
                                If strPreviousPath(intPosA) = "~" Then
                                    strPreviousPath(intPosA) = ""
                                End If
                            Next
                        End If
                    End If
                Next
                ' Blanked entries leave empty slots. These are collapsed and trimmed so that no
                ' empty reference remains.
                strResult = VB.Join(strActualPath, ";")
                While InStr(1, strResult, ";;") > 0
                    strResult = Replace(strResult, ";;", ";")
                End While
                If VB.Left(strResult, 1) = ";" Then strResult = Mid(strResult, 2)
                If VB.Right(strResult, 1) = ";" Then strResult = Mid(strResult, 1, Len(strResult) - 1)
                ' If the original list had named steps but the result has none, the original list
                ' is returned. For example, "../a;.." with intMinRefToJoin 1 first reduces to
                ' "..", then reverts to "../a;..".
                If Not blnInListOnlySingleSpec Then
                    If Replace(Replace(Replace(strResult, ".", ""), "/", ""), ";", "") = "" Then
                        strResult = strExpresList
                    End If
                End If
            End If
        End If
        GeneralInflOptimalizing = strResult
    End Function

    ''' <summary>
    ''' Each count-infl entry must hold at least two ":" separators. The first part is a segment
    ''' reference, and the text after the second ":" is a relative reference. The output entry is
    ''' that relative reference, then ":", then the path rXdU.GetRelRefBetween returns from this
    ''' segment to the referenced segment. When the attribute is absent or empty, the result is "".
    ''' </summary>
    Private Function CreateCountInfluenceStr() As String
        Dim strResult As String
        Dim strSplitInfl() As String
        Dim strCurrSplIn() As String
        Dim strSegmRef As String
        Dim strRelRef As String
        Dim intRef As Short

        strResult = ""
        If rXdU.HasElementNonEmptyAttribute(mobjSegmElm, "count-infl") Then
            strSplitInfl = VB.Split(rpU.GetAttribute(mobjSegmElm, "count-infl"), ";")
            ReDim strCurrSplIn(UBound(strSplitInfl))
            For intRef = 0 To UBound(strSplitInfl)
                strSegmRef = VB.Split(strSplitInfl(intRef), ":", 2)(0)
                strRelRef = VB.Split(strSplitInfl(intRef), ":", 3)(2)
                strCurrSplIn(intRef) = strRelRef & ":" & rXdU.GetRelRefBetween(mobjSegmElm, Nothing, "", strSegmRef)
            Next
            strResult = VB.Join(strCurrSplIn, ";")
        End If
        CreateCountInfluenceStr = strResult
    End Function

    Private Function CreateCountObjLine() As String
        Dim strResult As String
        Dim strSource As String

        strResult = ""
        strSource = mobjSegmElm.getAttribute("source")
        ' Only sources starting with "count::" produce a line. The expression is the text after
        ' the second colon.
        If Left(strSource, 7) = "count::" Then
            strResult = "   cnts.c.e" & mobjSegmElm.getAttribute("id") & " = new CNTElemCount(""" &
             rpU.TranslateExprToJS(Split(strSource, ":", 3)(2), "segment", "") & """,'" & CreateCountInfluenceStr() & "')" & vbNewLine
        End If
        CreateCountObjLine = strResult
    End Function

    ''' <summary>
    ''' Gives the number of visible repeats as text. An empty Repeat gives "1". Digits taken from
    ''' the text rpU.SubstrBetween returns after "(" are used; with no "(", the setting
    ''' PagesMaxVisibleRepeats is used. The value is never below 1.
    ''' </summary>
    Private Function GetRepeatVisibleMax() As String
        Dim strResult As String
        Dim strSegment As String
        Dim intRepVis As Short

        strSegment = Repeat
        If strSegment = "" Then Return "1"
        If InStr(strSegment, "(") > 0 Then
            ' The leading "0" turns a part with no digits into 0, which is then raised to 1. More
            ' digits than a Short can hold make CShort throw.
            strResult = "0" & rpU.SelectOnlyDigits(rpU.RemoveAllSpaces(rpU.SubstrBetween(strSegment, "(")), False, False, False)
            intRepVis = CShort(strResult)
        Else
            intRepVis = rpSettings.AppSettings.PagesMaxVisibleRepeats
        End If
        If intRepVis < 1 Then intRepVis = 1
        Return CStr(intRepVis)
    End Function

    ''' <summary>
    ''' Returns "from,to" taken from the part of Repeat before "(". "user" and "depend" give "0,-1",
    ''' and an empty Repeat gives "1,1".
    ''' </summary>
    Private Function GetRepeatRange() As String
        Dim strFromStr, strToStr As String
        Dim intFromInt, intToInt As Short
        Dim strResult As String
        Dim strFrom, strTo As String
        Dim strSegment As String

        strSegment = Repeat
        If strSegment = "" Then Return "1,1"
        If InStr(strSegment, "(") > 0 Then
            strFromStr = rpU.RemoveAllSpaces(rpU.SubstrBefore(strSegment, "("))
        Else
            strFromStr = rpU.RemoveAllSpaces(strSegment)
        End If
        strFromStr = LCase(strFromStr)
        If strFromStr = "user" Or strFromStr = "depend" Then
            Return "0,-1"
        Else
            ' Either "-" or "to" separates the bounds, and "-" is checked first. A single number
            ' is used as both bounds.
            If InStr(strFromStr, "-") > 0 Then
                strFrom = rpU.SubstrBefore(strFromStr, "-")
                strTo = rpU.SubstrBetween(strFromStr, "-")
            ElseIf InStr(strFromStr, "to") > 0 Then
                strFrom = rpU.SubstrBefore(strFromStr, "to")
                strTo = rpU.SubstrBetween(strFromStr, "to")
            Else
                strFrom = strFromStr
                strTo = strFromStr
            End If

            strResult = "0" & rpU.SelectOnlyDigits(strFrom, False, False, False)
            intFromInt = CShort(strResult)
            strResult = "0" & rpU.SelectOnlyDigits(strTo, False, False, False)
            intToInt = CShort(strResult)
            ' A to-value of 0 becomes 1, and from is capped at to. For example, "2-5(3)" gives
            ' "2,5", "7-3" gives "3,3" and "0" gives "0,1".
            If intToInt = 0 Then intToInt = 1
            If intFromInt > intToInt Then intFromInt = intToInt
            Return CStr(intFromInt) & "," & CStr(intToInt)
        End If
    End Function

    ''' <summary>
    ''' strFTpParts acts as a cache. Its four parts are filled from f-type only when part 0 is
    ''' empty, and they stay in the caller's array for later calls. Part 1 must be numeric for the
    ''' types that use it. Types not listed give 0.
    ''' </summary>
    Private Function GetFieldWidth(ByRef objSegmElm As MSXML2.IXMLDOMElement, ByRef strFTpParts() As String) As Short
        Dim strReadParts() As String
        Dim strParam As String
        Dim intResult As Short
        Dim blnIsUnique As Boolean
        Dim strFType As String

        If strFTpParts(0) = "" Then
            With rXdU
                strFType = rpU.GetAttribute(objSegmElm, "f-type")
                strReadParts = .ReadFType(strFType)
                strFTpParts(0) = strReadParts(0)
                strFTpParts(1) = strReadParts(1)
                strFTpParts(2) = strReadParts(2)
                strFTpParts(3) = strReadParts(3)
            End With
        End If
        ' A "u" as the second character of d-type marks the field as unique, which switches text
        ' width to the per-digit setting.
        If Mid(rpU.GetAttribute(objSegmElm, "d-type"), 2, 1) = "u" Then blnIsUnique = True
        If (strFTpParts(0) = "txf") Or rpU.GetAttribute(objSegmElm, "linked-offer") <> "" Then
            ' Width is one more than the length in part 1, times the per-character setting. With a
            ' length of 9 and a setting of 7, that gives 70.
            intResult = (1 + CShort(strFTpParts(1))) *
                        IIf(blnIsUnique, rpSettings.AppSettings.PagesInputDigitLength, rpSettings.AppSettings.PagesInputChatLength)
        Else
            Select Case strFTpParts(0)
                Case "txa"
                    ' CShort rounds to the nearest whole number. For example, a length of 10 gives
                    ' 101.6, which becomes 102.
                    intResult = CShort(CShort(strFTpParts(1)) * 8.16 + 20) 'Text Area
                Case "chb"
                    intResult = 20 'Check Box
                Case "chd"
                    intResult = 90
                Case "drd"
                    intResult = (1 + CShort(strFTpParts(1))) * rpSettings.AppSettings.PagesInputChatLength
                Case "img"
                    intResult = CShort(strFTpParts(1))
                Case "vid"
                    intResult = CShort(strFTpParts(1))
                Case "fil"
                    intResult = 120
            End Select
        End If
        Return intResult
    End Function

    ''' <summary>
    ''' A first-line label starts from PagesFirstLabelLength. Other labels start at 50 when their
    ''' word count minus one exceeds PagesMaxLabelRows, and at 0 otherwise. The longest word, times
    ''' PagesLabelCharLength, wins if it is larger.
    ''' </summary>
    Private Function GetLblWidth(ByRef strLabel As String, ByRef blnFOLine As Boolean) As Short
        Dim intResult As Short
        Dim intLblLength As Short

        If blnFOLine Then
            intResult = rpSettings.AppSettings.PagesFirstLabelLength
        Else
            ' Only one pass of double-space replacement is made, so runs of three or more spaces
            ' can still produce empty words, and these add to the count.
            If UBound(VB.Split(Replace(VB.Trim(strLabel), "  ", " "), " ")) > rpSettings.AppSettings.PagesMaxLabelRows Then
                intResult = 50
            Else
                intResult = 0
            End If
        End If
        intLblLength = CShort(rpSettings.AppSettings.PagesLabelCharLength * rpU.LengthOfTheLongestWord(strLabel))
        If intLblLength > intResult Then intResult = intLblLength
        Return intResult
    End Function

    ''' <summary>
    ''' Returns script for a select node, a specify node, or both. Each node gets a constructor line
    ''' followed by one assignment line per variable. Attribute values are placed between the quotes
    ''' as they stand.
    ''' </summary>
    Private Function CreateScrForSelSpcNd() As String
        Dim strResult As String
        Dim objVars As MSXML2.IXMLDOMNodeList
        Dim objSomeVaEl As MSXML2.IXMLDOMElement
        Dim strSelNdNo As String
        Dim strSpSpNo As String
        Dim objAllAEIML As MSXML2.IXMLDOMNodeList
        Dim objAlAEIML As MSXML2.IXMLDOMNodeList
        Dim objSomeAEIML As MSXML2.IXMLDOMNode
        Dim strIMEList As String
        Dim strOneIME As String
        Dim strSepar As String
        Dim strScriptSelNd As String
        Dim strSrcRef As String
        Dim strXSourceWay As String
        Dim strSpcSrcParRef As String
        Dim strFDKRefFromSeg As String
        Dim strParentSpecFSKRefFromSeg As String

        strScriptSelNd = ""
        strIMEList = ""
        strSepar = ""
        strResult = ""
        If HasSelectPossibility Then
            strSpSpNo = rpU.GetAttribute(mobjSegmElm, "select-num")

            ' The values of every attribute on select-node whose name starts with "select-string"
            ' are joined with ";".
            objAllAEIML = mobjSegmElm.selectNodes("./select-node/@*[starts-with(name(), 'select-string')]")
            For Each objSomeAEIML In objAllAEIML
                strIMEList = strIMEList & strSepar & objSomeAEIML.text
                strSepar = ";"
            Next objSomeAEIML
            strSepar = ""
            ' The names of final-document references that declare an interface named InterfcName
            ' are joined with ",".
            objAllAEIML = mobjSegmElm.selectNodes(rXdU.XdsFinalDocRef & "[interfaces/interface[@name='" & InterfcName & "']]/name")

            For Each objSomeAEIML In objAllAEIML
                strScriptSelNd = strScriptSelNd & strSepar & objSomeAEIML.text
                strSepar = ","
            Next objSomeAEIML
            strResult = "   snds.c.s_" & strSpSpNo & " = new SNDSSelNode(""" & strIMEList & """,'" & rpU.SubstrBetween(Source, ":") & "','" & strSpSpNo & "', '" & InterfcName & "','" & strScriptSelNd & "', '" & rpU.GetChildAttrText(mobjSegmElm, "select-node", "grp-by-pdk") & "()')" & vbNewLine
            objVars = mobjSegmElm.selectNodes("./select-node/variable")
            For Each objSomeVaEl In objVars
                strResult = strResult & "      snds.c.s_" & strSpSpNo & ".vars." & objSomeVaEl.getAttribute("name") & " = """ & objSomeVaEl.getAttribute("express") & """" & vbNewLine
                ' The by-compare value is written unquoted, so it is emitted as a script
                ' expression rather than a string.
                strResult = strResult & "      snds.c.s_" & strSpSpNo & ".vars." & objSomeVaEl.getAttribute("name") & "cmpr = " & objSomeVaEl.getAttribute("by-compare") & vbNewLine
            Next objSomeVaEl
        End If
        If HasSpecifyPossibility Then
            strSpcSrcParRef = rpU.GetAttribute(mobjSegmElm, "specific-num")
            mobjAssistSpecVarsElm = Nothing
            strResult = strResult & "   snds.c.s_" & strSpcSrcParRef & " = new SNDSSpecifNode(""" & strSpcSrcParRef &
              """,""" & rXdU.GetDocumentNameFromXDSPath(XSourceWay) & """,""" & GetFDKRefFromSeg() &
             """,""" & GetParentSpecFSKRefFromSeg() & """,""" & GetSpecSrcParentRef() & """,""" &
             GetSpecSourceRef() & """, """ & TranslateFilterToXPath(rpU.GetAttribute(mobjSegmElm, "starting-specification")) & """)" & vbNewLine
            ' Specify variables carry only express. Unlike select variables, they get no cmpr
            ' line.
            If Not (mobjAssistSpecVarsElm Is Nothing) Then
                objVars = mobjAssistSpecVarsElm.selectNodes("./variable")
                For Each objSomeVaEl In objVars
                    strResult = strResult & "      snds.c.s_" & strSpcSrcParRef & ".vars." & objSomeVaEl.getAttribute("name") & " = """ & objSomeVaEl.getAttribute("express") & """" & vbNewLine
                Next objSomeVaEl
            End If
        End If
        CreateScrForSelSpcNd = strResult
    End Function

End Class
