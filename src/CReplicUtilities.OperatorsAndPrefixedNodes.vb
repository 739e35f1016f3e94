' Holds helpers for the partial class: mapping two-letter operator codes to named operators, their
' levels and result types, inserting namespace-prefixed nodes into MSXML documents, and reading or
' writing semicolon-separated name:value strings. Option Compare Text makes every string
' comparison here case-insensitive, including Select Case labels, = tests and the URI match in
' GetExtNodeName. Node insertion runs InsertNodeByExtDef to InsertPrefixedNode to GetExtNodeName,
' which may add an xmlns declaration to the document element before building the qualified name.
' The word-value functions normalise their input the same way before searching for ";name:" or
' ";name=".
Option Compare Text

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.IO.Compression
Imports edtFTPnet
Imports System.Windows.Forms
Imports System.Xml.Schema
Imports System.Xml

Partial Friend Class CReplicUtilities
    ''' <summary>
    ''' Fills in a missing "alias" on an argument element of a call-method whose target, before the
    ''' colon, is brimeria.global.functions. It uses the function definition named by the call's
    ''' "run" attribute and the fns:argument at the same position. Names in the fixed set become the
    ''' lowercased name; any other name loses its first character, so "sTitle" becomes "title".
    ''' blnAsXPath reports whether that argument's type is "nodeset".
    ''' </summary>
    Private Sub SolveCxdAliasAttribute(ByRef objToElem As MSXML2.IXMLDOMElement,
                                      ByRef objContextElem As MSXML2.IXMLDOMElement,
                                      Optional ByRef blnAsXPath As Boolean = Nothing)
        Dim objFn As MSXML2.IXMLDOMElement
        Dim lngIdx As Long
        Dim strParName As String = ""
        Dim strParType As String = ""

        ' Reset first so every early exit leaves the caller with False.
        blnAsXPath = False
        If objToElem Is Nothing Or objContextElem Is Nothing Then Exit Sub

        ' An alias already present is never overwritten.
        If GetAttribute(objToElem, "alias") <> "" Then Exit Sub

        ' The empty Then branch means only matching call-method elements continue.
        If objContextElem.baseName = "call-method" And
          SubstrBefore(GetAttribute(objContextElem, "target"), ":") = "brimeria.global.functions" Then
        Else
            Exit Sub
        End If

        If RpTransfer.rpData.FnListElem Is Nothing Then Exit Sub

        objFn = RpTransfer.rpData.FnListElem.selectSingleNode(
            "*[local-name()='function' and @name='" & GetAttribute(objContextElem, "run") & "']"
            )
        If objFn Is Nothing Then Exit Sub

        ' The position is the count of preceding element siblings, so an element with two before
        ' it is matched to the third fns:argument.
        lngIdx = objToElem.selectNodes("preceding-sibling::*").length
        With objFn.selectNodes("fns:argument")
            ' Guarding on length leaves name and type empty for arguments beyond the defined list,
            ' so no alias is set and blnAsXPath stays False.
            If .length > lngIdx Then strParName = GetAttribute(.item(lngIdx), "name")
            If .length > lngIdx Then strParType = GetAttribute(.item(lngIdx), "type")
        End With
        If strParName <> "" Then
            Select Case LCase(strParName)
            Case "number", "string", "boolean", "date", "time", "xpath"
                objToElem.setAttribute("alias", LCase(strParName))
            Case Else: objToElem.setAttribute("alias", LCase(Strings.Mid(strParName, 2)))
            End Select
        End If

        If strParType = "nodeset" Then blnAsXPath = True
    End Sub
    ''' <summary>
    ''' Gives the level by the code's first letter: d is 100, l is 201 except la at 202, c is 300, j
    ''' is 401, m is 401 except mc and md at 402. Any other letter, including the p of pi and pn,
    ''' gives 0.
    ''' </summary>
    Public Function GetOperatorLevel(ByVal strOperRcgCode As String) As Short
        Select Case Strings.Left(strOperRcgCode, 1)
            Case "d"
                Return 100
            Case "l"
                If strOperRcgCode = "la" Then Return 202
                Return 201
            Case "c"
                Return 300
            Case "j"
                Return 401
            Case "m"
                If strOperRcgCode = "mc" Or strOperRcgCode = "md" Then Return 402
                Return 401
            Case Else: Return 0
        End Select
    End Function
    ''' <summary>
    ''' Any code not listed, including dc, maps to "object". ConvCxdOperToRcg maps "object" back to
    ''' dc, so that pair round-trips through Case Else.
    ''' </summary>
    Public Function ConvRcgToCxdOper(ByVal strRcgCode As String) As String
        Select Case strRcgCode
        Case "jn" : Return "join"
        Case "mp" : Return "plus"
        Case "mm" : Return "minus"
        Case "mc" : Return "multiply"
        Case "md" : Return "divide"
        Case "la" : Return "and"
        Case "pi" : Return "is"
        Case "pn" : Return "not"
        Case "lo" : Return "or"
        Case "ca" : Return "gt"
        Case "cb" : Return "lt"
        Case "cc" : Return "gt-or-equal"
        Case "cd" : Return "lt-or-equal"
        Case "cf" : Return "not-equal"
        Case "ce" : Return "equal"
        Case "cg" : Return "like"
        Case "ci" : Return "is-null"
        Case "cn" : Return "is-not-null"
        Case Else: Return "object"
        End Select
    End Function
    ''' <summary>
    ''' Result type of a named operator; "object" and unknown names give an empty string.
    ''' </summary>
    Public Function GetCxdOperDataType(ByVal strCxdOperator As String) As String
        Select Case strCxdOperator
        Case "join" : Return "text"
        Case "plus", "minus", "multiply",
                      "divide" : Return "number"
        Case "and", "is", "not", "or", "gt", "lt", "gt-or-equal",
                      "lt-or-equal", "not-equal", "equal", "like",
                      "is-null", "is-not-null" : Return "boolean"
        Case Else: Return ""
        End Select
    End Function
    ''' <summary>
    ''' Inverse of ConvRcgToCxdOper; names it does not know return an empty string rather than a
    ''' code.
    ''' </summary>
    Public Function ConvCxdOperToRcg(ByVal strCxdOperator As String) As String
        Select Case strCxdOperator
        Case "join" : Return "jn"
        Case "plus" : Return "mp"
        Case "minus" : Return "mm"
        Case "multiply" : Return "mc"
        Case "divide" : Return "md"
        Case "and" : Return "la"
        Case "is" : Return "pi"
        Case "not" : Return "pn"
        Case "or" : Return "lo"
        Case "gt" : Return "ca"
        Case "lt" : Return "cb"
        Case "gt-or-equal" : Return "cc"
        Case "lt-or-equal" : Return "cd"
        Case "not-equal" : Return "cf"
        Case "equal" : Return "ce"
        Case "like" : Return "cg"
        Case "is-null" : Return "ci"
        Case "is-not-null" : Return "cn"
        Case "object" : Return "dc"
        Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Each ". " becomes "." plus CRLF, so "One. Two." becomes "One." and "Two." on separate lines.
    ''' The argument itself is not changed.
    ''' </summary>
    Public Function AddLnEndsBtwSenteces(ByRef strSentences As String) As String
        If InStr(strSentences, ". ", CompareMethod.Text) > 0 Then
            Return Replace(strSentences, ". ", "." & vbCrLf, 1, -1, CompareMethod.Text)
        Else
            Return strSentences
        End If
    End Function
    ''' <summary>
    ''' Wraps token i as "(x = 'true')" unless it is compared directly. The pair after it (i+1, i+2)
    ''' or the pair before it (i-2, i-1) must be ce or cf followed by ve. The backward check needs i
    ''' &gt; 1 so that index i-2 exists.
    ''' </summary>
    Private Function SolveBooleanEmpty(ByVal i As Long,
                                      ByRef strExpressArr() As String,
                                      ByRef strPartCont As String) As String
        Dim strFwNxt As String = ""
        Dim strBkNxt As String = ""

        If UBound(strExpressArr) >= i + 2 Then strFwNxt = strExpressArr(i + 1) & "~" & strExpressArr(i + 2)
        If i > 1 Then strBkNxt = strExpressArr(i - 2) & "~" & strExpressArr(i - 1)
        If strFwNxt = "ce~ve" Or strFwNxt = "cf~ve" Or
           strBkNxt = "ce~ve" Or strBkNxt = "cf~ve" Then
            Return strPartCont
        Else
            Return "(" & strPartCont & " = 'true')"
        End If
    End Function
    ''' <summary>
    ''' Builds a node from a definition element. intForm becomes 0 for an element, 1 for an
    ''' attribute, plus 2 when blnLikeXsl, giving XSL element 2 or XSL attribute 3. The prefix comes
    ''' from the "nsp" attribute and the URI from the owning DocumentDef's matching xml-ns child.
    ''' Returns Nothing when the definition or its owning DocumentDef is missing.
    ''' </summary>
    Public Function InsertNodeByExtDef(ByRef objParentElm As MSXML2.IXMLDOMElement,
                                      ByRef objNodeDefElm As MSXML2.IXMLDOMElement,
                                      Optional ByRef blnLikeXsl As Boolean = Nothing,
                                      Optional ByRef objOwnExtDocDefElm As MSXML2.IXMLDOMElement =
                                        Nothing) As MSXML2.IXMLDOMNode
        Dim strNodeName As String = ""
        Dim intForm As Short
        Dim strPrefix As String
        Dim strUri As String

        InsertNodeByExtDef = Nothing
        If objNodeDefElm Is Nothing Then Exit Function

        If GetAttribute(objNodeDefElm, "node") = "attribute" Then intForm = 1
        If blnLikeXsl Then intForm = intForm + 2

        Select Case objNodeDefElm.nodeName
        Case "DocumentDef"
            ' Because the parameter is ByRef, the caller's variable receives the owning
            ' DocumentDef found here.
            If objOwnExtDocDefElm Is Nothing Then objOwnExtDocDefElm = objNodeDefElm
            strNodeName = GetChildNdText(objNodeDefElm, "name")
        Case "area", "element"
            If objOwnExtDocDefElm Is Nothing Then _
              objOwnExtDocDefElm = objNodeDefElm.selectSingleNode("ancestor::DocumentDef")
            ' Other node names leave strNodeName empty, which makes InsertPrefixedNode return
            ' Nothing.
            strNodeName = objNodeDefElm.getAttribute("name")
        End Select

        If objOwnExtDocDefElm Is Nothing Then Exit Function
        strPrefix = GetAttribute(objNodeDefElm, "nsp")
        strUri = GetAttribute(objOwnExtDocDefElm.selectSingleNode("xml-ns[@name='" & strPrefix & "']"), "uri")

        ' An empty URI makes InsertPrefixedNode return Nothing, since blnAddAtNoneUri is left at
        ' its default.
        InsertNodeByExtDef = InsertPrefixedNode(objParentElm, strNodeName, strUri, strPrefix,, intForm)
    End Function
    ''' <summary>
    ''' Returns Nothing for a missing parent or empty local name. An empty URI is allowed only with
    ''' blnAddAtNoneUri, and then the name stays unprefixed. Otherwise GetExtNodeName supplies the
    ''' prefix, declaring the namespace if needed. intForm picks the node kind the same way as in
    ''' InsertNodeByExtDef.
    ''' </summary>
    Public Function InsertPrefixedNode(ByRef objParentElm As MSXML2.IXMLDOMElement,
                                      ByRef strLocalName As String,
                                      ByRef strUri As String,
                                      ByRef strPrefixNmIfMissing As String,
                                      Optional ByRef blnAddAtNoneUri As Boolean = Nothing,
                                      Optional ByRef intForm As Short = 0) As MSXML2.IXMLDOMNode
        Dim strNodeName As String

        InsertPrefixedNode = Nothing
        If objParentElm Is Nothing Then Exit Function

        If strLocalName = "" Then Exit Function

        If strUri = "" Then
            If Not blnAddAtNoneUri Then Exit Function
            strNodeName = strLocalName
        Else
            strNodeName = GetExtNodeName(objParentElm, strLocalName, strUri, strPrefixNmIfMissing)
        End If

        Select Case intForm
        Case 1
            ' The attribute is created from the qualified name alone. Only the element branch
            ' passes strUri on, to InsertElm.
            InsertPrefixedNode = objParentElm.setAttributeNode(objParentElm.ownerDocument.createAttribute(strNodeName))
        Case 2
            InsertPrefixedNode = InsertXSLElement(objParentElm, strNodeName, False)
        Case 3
            InsertPrefixedNode = InsertXSLAttribute(objParentElm, strNodeName, False)
        Case Else
            InsertPrefixedNode = InsertElm(objParentElm, strNodeName, False, Nothing, strUri, False)
        End Select

    End Function
    ''' <summary>
    ''' Returns "prefix:local" for the URI, or just the local name when the URI is the default
    ''' namespace. It reuses the first xmlns attribute on the document element whose value matches.
    ''' Otherwise it declares the URI there, using strPrefixNmIfMissing if that prefix is free, else
    ''' the default namespace if none is declared, else the first unused nsN. strPrefixNmIfMissing
    ''' is ByRef and is cleared when its prefix is taken.
    ''' </summary>
    Public Function GetExtNodeName(ByRef objContextElm As MSXML2.IXMLDOMElement,
                                  ByRef strLocalName As String,
                                  ByRef strUri As String,
                                  ByRef strPrefixNmIfMissing As String) As String
        Dim objAttr As MSXML2.IXMLDOMAttribute
        Dim objDocElm As MSXML2.IXMLDOMElement
        Dim strPrefix As String = ""

        objDocElm = objContextElm.ownerDocument.documentElement
        For Each objAttr In objDocElm.attributes
            ' Under Option Compare Text this URI match ignores case.
            If objAttr.value = strUri Then
                If Strings.Left(objAttr.nodeName, 5) = "xmlns" Then strPrefix = objAttr.nodeName : Exit For
            End If
        Next
        If strPrefix = "" And strUri <> "" Then

            If strPrefixNmIfMissing <> "" Then
                ' A missing attribute comes back from MSXML getAttribute as Null, seen here as
                ' DBNull.
                If Not IsDBNull(objDocElm.getAttribute("xmlns:" & strPrefixNmIfMissing)) Then _
                      strPrefixNmIfMissing = ""
            End If
            If strPrefixNmIfMissing = "" Then
                If IsDBNull(objDocElm.getAttribute("xmlns")) Then
                    strPrefix = ""
                Else
                    Dim intIdNum As Short = 1
                    strPrefix = "xmlns:ns1"
                    ' If xmlns:ns1 and xmlns:ns2 exist, the loop stops at ns3.
                    Do Until IsDBNull(objDocElm.getAttribute(strPrefix))
                        intIdNum = intIdNum + 1
                        strPrefix = "xmlns:ns" & intIdNum
                    Loop
                    strPrefix = "ns" & intIdNum
                End If
            Else
                strPrefix = strPrefixNmIfMissing
            End If
            objDocElm.setAttribute("xmlns" & IIf(strPrefix = "", "", ":") & strPrefix, strUri)
        Else
            ' "xmlns:abc" yields "abc"; a bare "xmlns" match yields an empty prefix, i.e. the
            ' default namespace.
            If InStr(1, strPrefix, ":", CompareMethod.Text) > 0 Then
                strPrefix = Strings.Mid(strPrefix, InStr(1, strPrefix, ":", CompareMethod.Text) + 1)
            Else
                strPrefix = ""
            End If
        End If
        Return strPrefix & IIf(strPrefix = "", "", ":") & strLocalName
    End Function
    ''' <summary>
    ''' Maps dkey and skey to themselves, fdkey to fdk and fskey to fsk, then prepends strPrefix, so
    ''' ("fdkey", "x_") gives "x_fdk". Empty or unknown keys give an empty string.
    ''' </summary>
    Public Function GetInDocKeyAttribName(ByRef strKeyName As String,
                                         Optional ByRef strPrefix As String = "") As String
        Dim strCompiledAttrName As String = ""

        Select Case strKeyName
        Case "" : Return ""
        Case "dkey" : strCompiledAttrName = "dkey"
        Case "skey" : strCompiledAttrName = "skey"
        Case "fdkey" : strCompiledAttrName = "fdk"
        Case "fskey" : strCompiledAttrName = "fsk"
        Case Else : Return ""
        End Select
        If strPrefix <> "" Then strCompiledAttrName = strPrefix & strCompiledAttrName

        Return strCompiledAttrName
    End Function
    Public Function ExistValueWord(ByVal strExpr As String,
                    ByRef strValName As String,
                    Optional ByRef blnEquals As Boolean = Nothing) As Boolean
        Dim strAssignType As String = ":"
        Dim lngNmStartPos As Long

        If blnEquals Then strAssignType = "="

        ' Wrapping in semicolons lets the first and last pairs be found by the same ";name:"
        ' search. Removing "; " and " :" lets "a : 1; b:2" match as well.
        strExpr = ";" & strExpr & ";"
        strExpr = Replace(strExpr, "; ", ";", 1, -1, CompareMethod.Text)
        strExpr = Replace(strExpr, " " & strAssignType, strAssignType, 1, -1, CompareMethod.Text)

        lngNmStartPos = InStr(1, strExpr, ";" & strValName & strAssignType, CompareMethod.Text)

        Return lngNmStartPos > 0
    End Function
    ''' <summary>
    ''' For ";a:1;b:2;" and name "b" the match is at 5. The value starts at 5 + 1 + 2 = 8 and is cut
    ''' at the next semicolon, giving "2". A missing name returns an empty string.
    ''' </summary>
    Public Function GetWordValue(ByVal strExpr As String,
                                    ByRef strValName As String,
                                    Optional ByRef blnEquals As Boolean = Nothing) As String
        Dim strValContent As String = ""
        Dim intNmStartPos As Short
        Dim strAssignType As String = ":"

        If blnEquals Then strAssignType = "="

        strExpr = ";" & strExpr & ";"
        strExpr = Replace(strExpr, "; ", ";", 1, -1, CompareMethod.Text)
        strExpr = Replace(strExpr, " " & strAssignType, strAssignType, 1, -1, CompareMethod.Text)

        intNmStartPos = InStr(1, strExpr, ";" & strValName & strAssignType, CompareMethod.Text)
        If intNmStartPos = 0 Then Return strValContent
        strValContent = Strings.Mid(strExpr, intNmStartPos + Strings.Len(strValName) + 2)
        strValContent = Strings.Left(strValContent, InStr(1, strValContent, ";", CompareMethod.Text) - 1)

        Return strValContent
    End Function
    ''' <summary>
    ''' Replaces the value after "name:" or appends "name:value;" when the name is absent. The
    ''' string keeps a trailing semicolon and drops the leading one. "a:1" with b=2 gives
    ''' "a:1;b:2;", and ";a:1;b:2;" with a=9 gives "a:9;b:2;". Returns False only for an empty name,
    ''' leaving strExpr untouched.
    ''' </summary>
    Public Function SetWordValue(ByRef strExpr As String,
                                    ByRef strValName As String,
                                    ByRef strValValue As String,
                                    Optional ByRef blnEquals As Boolean = Nothing) As Boolean
        Dim strAssignType As String = ":"

        Dim intNmStartPos As Short

        If blnEquals Then strAssignType = "="

        If strValName = "" Then Exit Function

        strExpr = ";" & strExpr & ";"
        strExpr = Replace(strExpr, "; ", ";", 1, -1, CompareMethod.Text)
        strExpr = Replace(strExpr, " ;", ";", 1, -1, CompareMethod.Text)
        ' Collapsing ";;" turns an empty expression into a single ";" so appending yields "b:2;"
        ' rather than a leading semicolon.
        strExpr = Replace(strExpr, ";;", ";", 1, -1, CompareMethod.Text)
        strExpr = Replace(strExpr, " " & strAssignType, strAssignType, 1, -1, CompareMethod.Text)
        intNmStartPos = InStr(1, strExpr, ";" & strValName & strAssignType, CompareMethod.Text)
        If intNmStartPos = 0 Then
            strExpr = Strings.Mid(strExpr, 2) & strValName & strAssignType & strValValue & ";"
        Else
            strExpr = Strings.Mid(strExpr, 2, intNmStartPos + Strings.Len(strValName & strAssignType) - 1) & strValValue &
                              Strings.Mid(strExpr, InStr(intNmStartPos + Strings.Len(strValName & strAssignType), strExpr, ";", CompareMethod.Text))
        End If

        Return True
    End Function
    ''' <summary>
    ''' Scans characters 1 to intIdx and collects the first run of name characters in the current
    ''' semicolon-separated part, skipping text inside single quotes. The name is returned only if a
    ''' non-name character closed it before intIdx; a name still open at intIdx gives an empty
    ''' string.
    ''' </summary>
    Public Function GetPartNameByPos(ByVal strExpr As String,
                               ByRef intIdx As Short,
                               Optional ByRef blnDashIsValid As Boolean = Nothing) As String
        Dim strPartName As String = ""
        Dim strOneChar As String
        Dim i As Short

        GetPartNameByPos = ""
        strPartName = ""

        ' intIdx is ByRef, so the caller's value is clamped to the string length.
        If Len(strExpr) < intIdx Then intIdx = Len(strExpr)
        Dim blnIsName As Boolean, blnIsNameClosed As Boolean
        Dim blnApoOpen As Boolean
        For i = 1 To intIdx

            strOneChar = Mid(strExpr, i, 1)

            If Not blnIsNameClosed And Not blnApoOpen Then

                If IsItQNameChar(strOneChar, 0, blnDashIsValid, False, False) Then
                    strPartName = strPartName & strOneChar
                    blnIsName = True
                Else
                    If blnIsName Then blnIsNameClosed = True
                End If
            End If

            If Not blnApoOpen Then
                ' A semicolon outside quotes starts a new part, discarding the name gathered so
                ' far.
                If strOneChar = ";" Then
                    strPartName = ""
                    blnIsNameClosed = False
                    blnIsName = False
                ElseIf strOneChar = "'" Then
                    blnApoOpen = True
                End If
            Else
                If strOneChar = "'" Then
                    blnApoOpen = False
                End If
            End If
        Next

        If Not blnIsNameClosed Then Return ""

        Return strPartName

    End Function

    ''' <summary>
    ''' Converts "h:m:s" to seconds; "1:02:03" gives 3600 + 120 + 3 = 3723. Prefixing "0" turns an
    ''' empty part into zero. A missing part or a non-numeric one jumps to ErrExit with the total
    ''' reached so far, so "2:30" returns 9000.
    ''' </summary>
    Public Function CToSec(ByRef strTime As String) As Integer
        On Error GoTo ErrExit
        Dim astrHmsArr() As String
        astrHmsArr = Split(strTime, ":", , CompareMethod.Text)
        CToSec = CInt("0" & Trim(astrHmsArr(0))) * 3600
        CToSec = CToSec + CInt("0" & Trim(astrHmsArr(1))) * 60
        CToSec = CToSec + CInt("0" & Trim(astrHmsArr(2)))
ErrExit:
        On Error GoTo 0
    End Function

End Class
