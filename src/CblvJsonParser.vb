' Converts JSON text into an MSXML DOM document under a namespaced wrapper element, with one
' element per JSON value tagged by a type attribute. The public ParseContent sets up the document
' and a shared ParsePoit cursor, then starts a recursive descent in which the object and array
' readers call the private ParseContent overload for each value. Every reader expects the cursor
' on its first character and leaves it on the value's last character, so the caller's
' SelectNextChar steps past it. Failures return False up the chain, and the public method turns
' them into an error text with context.
Option Compare Text
Option Strict Off
Option Explicit On

Public Class CblvJsonParser

    ''' <summary>
    ''' Document being built by the current ParseContent call; replaced on each call and returned to
    ''' the caller.
    ''' </summary>
    Private mobjResDom As MSXML2.DOMDocument60

    ''' <summary>
    ''' Cursor shared by all readers through ByRef: indexLng is the zero-based position of the
    ''' current character (-1 before the first), contextElem receives new children, itemElem will
    ''' hold the value being read.
    ''' </summary>
    Private Structure ParsePoit
        Friend indexLng As Long
        Friend lengthLng As Long
        Friend contextElem As MSXML2.IXMLDOMElement
        Friend itemElem As MSXML2.IXMLDOMElement
    End Structure

    ''' <summary>
    ''' Cleared at the start of each ParseContent call; it stays empty when the call ends early
    ''' without an error, such as on blank input or a cancelled name prompt.
    ''' </summary>
    Public ReadOnly Property sError As String
        Get
            Return mstrErr
        End Get
    End Property
    Private mstrErr As String = ""
    Public Function ParseContent(ByRef strContent As String, Optional strRootName As String = "") As MSXML2.DOMDocument60
        Dim tpePoint As ParsePoit
        mstrErr = ""
        mobjResDom = New MSXML2.DOMDocument60
        ' The wrapper and the SelectionNamespaces property bind the jsn prefix to the same
        ' namespace, so XPath queries on the result can use jsn:.
        mobjResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><jsn:wrapper xmlns:jsn='" & rpData.NsActJson & "'/>")
        mobjResDom.setProperty("SelectionNamespaces", "xmlns:jsn='" & rpData.NsActJson & "'")
        ' Blank or whitespace-only content returns this document with only the wrapper.
        ParseContent = mobjResDom
        With tpePoint
            .indexLng = -1
            .lengthLng = Len(strContent)
            .contextElem = Nothing
            .itemElem = Nothing
        End With
        SelectNextChar(strContent, tpePoint)
        If tpePoint.lengthLng <= tpePoint.indexLng Then Exit Function
        If strContent.Substring(tpePoint.indexLng, 1) <> "{" And strContent.Substring(tpePoint.indexLng, 1) <> "[" Then
            mstrErr = rpLang("CblvJsonParser", 1, 1, 1, False, "", False)
            ParseContent = Nothing
            Exit Function
        End If
        tpePoint.contextElem = rpU.InsertElm(mobjResDom.documentElement, "jsn:root", False, Nothing, rpData.NsActJson, False)
        ' An empty answer or a cancelled prompt ends with Nothing and no message.
        If strRootName = "" Then strRootName = InputBox(rpLang("CblvJsonParser", 1, 3, 1, False, "", False), rpData.Caption)
        If strRootName <> "" Then tpePoint.contextElem.setAttribute("type-name", strRootName) Else ParseContent = Nothing : Exit Function
        ' For a top-level array, the root gets the type array and each value a jsn:element child,
        ' as for an array inside the document.
        If strContent.Substring(tpePoint.indexLng, 1) = "[" Then
            tpePoint.contextElem.setAttribute("type", "array")
        End If
        ' The If operator evaluates only the chosen branch. A top-level object's properties become
        ' direct children of jsn:root, which gets no type attribute.
        If If(strContent.Substring(tpePoint.indexLng, 1) = "[", ParseArrayContent(strContent, tpePoint), ParseObjectContent(strContent, tpePoint)) = False Then
            mstrErr &= rpLang("CblvJsonParser", 1, 2, 1, False, "", False) & vbCrLf & vbCrLf
            ' The error text shows up to about 100 characters before the failure position, the
            ' marker, and up to about 100 after it.
            If tpePoint.indexLng <= 100 Then
                mstrErr &= Left(strContent, tpePoint.indexLng)
            Else
                mstrErr &= Mid(strContent, tpePoint.indexLng - 100, 100)
            End If
            mstrErr &= "►►►"
            If tpePoint.indexLng + 100 >= tpePoint.lengthLng Then
                mstrErr &= Mid(strContent, tpePoint.indexLng, tpePoint.lengthLng - tpePoint.indexLng + 1)
            Else
                mstrErr &= Mid(strContent, tpePoint.indexLng, 100)
            End If
            ParseContent = Nothing
        End If

    End Function
    ''' <summary>
    ''' On success the cursor rests on the closing brace; an object with only whitespace between the
    ''' braces adds no children.
    ''' </summary>
    Private Function ParseObjectContent(ByRef strContent As String, ByRef tpePoint As ParsePoit) As Boolean
        ParseObjectContent = False
        If strContent.Substring(tpePoint.indexLng, 1) <> "{" Then Exit Function
        If tpePoint.contextElem Is Nothing Then Exit Function
        SelectNextChar(strContent, tpePoint)
        If Mid(strContent, tpePoint.indexLng + 1, 1) = "}" Then
            ParseObjectContent = True
        Else
            If ReadObjectProperties(strContent, tpePoint) = False Then Exit Function
            If Mid(strContent, tpePoint.indexLng + 1, 1) <> "}" Then Exit Function
            ParseObjectContent = True
        End If
    End Function
    Private Function ReadObjectProperties(ByRef strContent As String, ByRef tpePoint As ParsePoit) As Boolean
        Dim strPropertyName As String
        Dim strQname As String
        ReadObjectProperties = False
        ' Reads one property a round and goes on while a comma follows, so the depth stays the
        ' same however many properties there are.
        Do
            strPropertyName = ReadStringContent(strContent, tpePoint)
            ' An empty key, or a key position that isn't a quote, fails the parse, since
            ' ReadStringContent returns an empty string in both cases.
            If strPropertyName = "" Then Exit Function
            strQname = rpU.ConvertToQName(strPropertyName, True, True, False, True, 0, True)
            If strQname = "" Then Exit Function
            ' When the key had to be changed into a valid name, the JSON key is kept in orig-name.
            tpePoint.itemElem = rpU.InsertElm(tpePoint.contextElem, strQname, False, Nothing, "", False)
            If strPropertyName <> strQname Then tpePoint.itemElem.setAttribute("orig-name", strPropertyName)
            SelectNextChar(strContent, tpePoint)
            If Mid(strContent, tpePoint.indexLng + 1, 1) <> ":" Then Exit Function
            SelectNextChar(strContent, tpePoint)
            If ParseContent(strContent, tpePoint) = False Then Exit Function
            SelectNextChar(strContent, tpePoint)
            ' Anything but a comma ends the list and is left for ParseObjectContent to check as
            ' the closing brace. A trailing comma fails, because the next round reads the brace as
            ' a key.
            If Mid(strContent, tpePoint.indexLng + 1, 1) <> "," Then Exit Do
            SelectNextChar(strContent, tpePoint)
        Loop
        ReadObjectProperties = True
    End Function
    ''' <summary>
    ''' Same shape as ParseObjectContent; on success the cursor rests on the closing bracket.
    ''' </summary>
    Private Function ParseArrayContent(ByRef strContent As String, ByRef tpePoint As ParsePoit) As Boolean
        ParseArrayContent = False
        If strContent.Substring(tpePoint.indexLng, 1) <> "[" Then Exit Function
        If tpePoint.contextElem Is Nothing Then Exit Function
        SelectNextChar(strContent, tpePoint)
        If Mid(strContent, tpePoint.indexLng + 1, 1) = "]" Then
            ParseArrayContent = True
        Else
            If ReadArrayValues(strContent, tpePoint) = False Then Exit Function
            If Mid(strContent, tpePoint.indexLng + 1, 1) <> "]" Then Exit Function
            ParseArrayContent = True
        End If
    End Function
    Private Function ReadArrayValues(ByRef strContent As String, ByRef tpePoint As ParsePoit) As Boolean
        ReadArrayValues = False
        Do
            ' Each value gets its own jsn:element child, in document order. A trailing comma
            ' fails, because the bracket is then read as a number and gives an empty result.
            tpePoint.itemElem = rpU.InsertElm(tpePoint.contextElem, "jsn:element", False, Nothing, rpData.NsActJson, False)
            If ParseContent(strContent, tpePoint) = False Then Exit Function
            SelectNextChar(strContent, tpePoint)
            If Mid(strContent, tpePoint.indexLng + 1, 1) <> "," Then Exit Do
            SelectNextChar(strContent, tpePoint)
        Loop
        ReadArrayValues = True
    End Function
    ''' <summary>
    ''' Makes the item element the context, so nested objects and arrays add their children to it,
    ''' then restores both elements so the caller's loop goes on at the same level. A failure
    ''' returns False without restoring them, and the whole parse stops.
    ''' </summary>
    Private Function ParseContent(ByRef strContent As String, ByRef tpePoint As ParsePoit) As Boolean
        Dim elmHold As MSXML2.IXMLDOMElement
        Dim elmHold2 As MSXML2.IXMLDOMElement
        elmHold = tpePoint.contextElem
        elmHold2 = tpePoint.itemElem
        tpePoint.contextElem = tpePoint.itemElem
        tpePoint.itemElem = Nothing
        ' Option Compare Text makes the literal checks below case-insensitive, so TRUE or Null are
        ' accepted and written back in lower case.
        Select Case LCase(Mid(strContent, tpePoint.indexLng + 1, 1))
            Case "{"
                tpePoint.contextElem.setAttribute("type", "object")
                If ParseObjectContent(strContent, tpePoint) = False Then Exit Function
            Case "["
                tpePoint.contextElem.setAttribute("type", "array")
                If ParseArrayContent(strContent, tpePoint) = False Then Exit Function
            Case """"
                tpePoint.contextElem.setAttribute("type", "string")
                ' The raw text between the quotes is stored, escape sequences unchanged.
                tpePoint.contextElem.text = ReadStringContent(strContent, tpePoint)
            Case "t"
                If LCase(Mid(strContent, tpePoint.indexLng + 1, 4)) <> "true" Then Exit Function
                tpePoint.contextElem.setAttribute("type", "boolean")
                tpePoint.contextElem.text = "true"
                ' Moves onto the literal's last character so the caller's SelectNextChar steps
                ' past it; false and null do the same.
                tpePoint.indexLng += 3
            Case "f"
                If LCase(Mid(strContent, tpePoint.indexLng + 1, 5)) <> "false" Then Exit Function
                tpePoint.contextElem.setAttribute("type", "boolean")
                tpePoint.contextElem.text = "false"
                tpePoint.indexLng += 4
            Case "n"
                If LCase(Mid(strContent, tpePoint.indexLng + 1, 4)) <> "null" Then Exit Function
                tpePoint.contextElem.setAttribute("type", "null")
                tpePoint.contextElem.text = "null"
                tpePoint.indexLng += 3
            Case Else
                ' An empty result means no number could be read at this character, so the value
                ' fails.
                tpePoint.contextElem.text = ReadNumbersContent(strContent, tpePoint)
                If tpePoint.contextElem.text = "" Then Exit Function
                tpePoint.contextElem.setAttribute("type", "number")
        End Select
        tpePoint.contextElem = elmHold
        tpePoint.itemElem = elmHold2
        ParseContent = True

    End Function
    ''' <summary>
    ''' Always advances at least one character before skipping spaces, tabs, CR and LF. At the end
    ''' of the text it stops with indexLng equal to lengthLng, where Mid gives the callers an empty
    ''' string.
    ''' </summary>
    Private Sub SelectNextChar(ByRef strContent As String, ByRef tpePoint As ParsePoit)
        Dim chrSelected As String
        Do While tpePoint.lengthLng > tpePoint.indexLng
            tpePoint.indexLng += 1
            If tpePoint.indexLng >= tpePoint.lengthLng Then Exit Sub
            chrSelected = strContent.Substring(tpePoint.indexLng, 1)
            If chrSelected <> " " AndAlso chrSelected <> vbCr AndAlso chrSelected <> vbLf AndAlso chrSelected <> vbTab Then Exit Sub
        Loop
    End Sub
    Private Function ReadStringContent(ByRef strContent As String, ByRef tpePoint As ParsePoit) As String
        Dim lngIndexStart As Long = tpePoint.indexLng
        Dim hasEscape As Boolean = False
        ReadStringContent = ""
        ' Returns an empty string without moving when the current character isn't a quote.
        If Mid(strContent, tpePoint.indexLng + 1, 1) <> """" Then Exit Function
        Do While tpePoint.lengthLng > tpePoint.indexLng
            tpePoint.indexLng += 1
            Dim chrSelected As String = Mid(strContent, tpePoint.indexLng + 1, 1)
            If chrSelected = """" Then
                If hasEscape = True Then
                    hasEscape = False
                Else
                    Exit Do
                End If
            ElseIf chrSelected = "\" Then
                ' Toggling lets backslash pairs cancel: in "a\"b" the middle quote is escaped,
                ' while in "a\\" the next quote ends the string.
                hasEscape = Not hasEscape
            Else
                If hasEscape = True Then hasEscape = False
            End If
        Loop
        ' The cursor is left on the closing quote. Without a closing quote the loop runs to the
        ' end and the rest of the text is returned.
        If tpePoint.indexLng > lngIndexStart Then
            ReadStringContent = strContent.Substring(lngIndexStart + 1, tpePoint.indexLng - lngIndexStart - 1)
        End If
    End Function
    ''' <summary>
    ''' Leaves the cursor on the number's last character. For -12.5 followed by a comma it returns
    ''' -12.5; for 1-2 it stops at the minus and returns 1.
    ''' </summary>
    Private Function ReadNumbersContent(ByRef strContent As String, ByRef tpePoint As ParsePoit) As String
        Dim lngIndexStart As Long = tpePoint.indexLng
        Dim hasDecimalPoint As Boolean = False
        ReadNumbersContent = ""
        Do While tpePoint.lengthLng > tpePoint.indexLng
            Dim chrSelected As String = strContent.Substring(tpePoint.indexLng, 1)
            ' A sign is accepted only as the first character or after an exponent's e, and a
            ' decimal point only once. Any other character ends the number. A misplaced e fails
            ' the conversion below.
            If chrSelected = "0" Or chrSelected = "1" Or chrSelected = "2" Or chrSelected = "3" Or chrSelected = "4" Or chrSelected = "5" Or chrSelected = "6" Or chrSelected = "7" Or chrSelected = "8" Or chrSelected = "9" Or chrSelected = "e" Then

            ElseIf chrSelected = "-" Or chrSelected = "+" Then
                If lngIndexStart < tpePoint.indexLng AndAlso strContent.Substring(tpePoint.indexLng - 1, 1) <> "e" Then
                    Exit Do
                End If
            ElseIf chrSelected = "." Then
                If hasDecimalPoint = True Then
                    Exit Do
                Else
                    hasDecimalPoint = True
                End If
            Else
                Exit Do
            End If
            tpePoint.indexLng += 1
        Loop
        If tpePoint.indexLng > lngIndexStart Then
            ReadNumbersContent = strContent.Substring(lngIndexStart, tpePoint.indexLng - lngIndexStart)
            Dim dblVal As Decimal
            Try
                ' The conversion only checks that the text is a number; its value is discarded and
                ' the stored text keeps its dot. CDec reads the text with the current culture.
                dblVal = CDec(ReadNumbersContent.Replace(".", ","))
            Catch ex As Exception
                ' The cursor goes back to the number's start and the empty result fails the value.
                tpePoint.indexLng = lngIndexStart
                ReadNumbersContent = ""
                Exit Function
            End Try
        End If
        ' Steps back onto the number's last character, unless the number ran to the end of the
        ' text.
        If tpePoint.lengthLng > tpePoint.indexLng Then tpePoint.indexLng -= 1
    End Function
End Class
