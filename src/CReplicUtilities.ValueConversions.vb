' Turns loosely formatted text, mostly attribute values read from MSXML DOM elements, into
' booleans, numbers and dates, and also reads and writes whole text files and grows string and
' Short arrays in place. Each ConvAttrTo* wrapper passes GetAttribute's result to the matching
' ConvStrTo* function, so a missing attribute or a non-element node gives 0, False or an empty
' Date. Date text is first normalized by PrepareDateStr and then parsed by PrepareDate. Option
' Compare Text makes every `=`, Select Case and InStr comparison here case-insensitive, and the
' keyword matching and duplicate checks depend on that. The shared flag mblnSpecProt turns on
' logging through ProtocolSpec.
Option Compare Text
Option Strict Off
Option Explicit On
Imports MSXML2
Imports VB = Microsoft.VisualBasic


Partial Friend Class CReplicUtilities


    ''' <summary>
    ''' Output mode replaces any existing file, and PrintLine adds a line terminator after the text.
    ''' Returns True on success, or False after trying to close the handle on any error raised after
    ''' the handler is set.
    ''' </summary>
    Public Function SavePlainText(ByVal strFolderAndFileName As String, ByRef strTextToSave As String) As Boolean
        Dim shtFile As Short

        If mblnSpecProt Then Call ProtocolSpec.AddLine("Saving plain text to " & strFolderAndFileName, False, "")

        On Error GoTo Err_catch
        shtFile = FreeFile()
        FileOpen(shtFile, strFolderAndFileName, OpenMode.Output)
        PrintLine(shtFile, strTextToSave)
        FileClose(shtFile)

        Return True

Err_catch:
        ' Resume Next lets FileClose fail quietly when the handle was never opened.
        On Error Resume Next
        FileClose(shtFile)
        On Error GoTo 0

        Return False

    End Function


    ''' <summary>
    ''' Returns the whole file as one string, or "" when MyDir reports the file absent or any read
    ''' step fails.
    ''' </summary>
    Public Function LoadPlainText(ByRef strFolderAndFileName As String) As String
        Dim shtFile As Short

        LoadPlainText = ""

        If mblnSpecProt Then Call ProtocolSpec.AddLine("Loading plain text to " & strFolderAndFileName, False, "")

        On Error GoTo Err_catch
        If MyDir(strFolderAndFileName, FileAttribute.Normal) = "" Then Exit Function

        shtFile = FreeFile()
        ' This second handler takes over once a handle number exists, so a failure after opening
        ' also closes the file. Err_catch_reading then falls through to Err_catch, which clears
        ' the result.
        On Error GoTo Err_catch_reading
        FileOpen(shtFile, strFolderAndFileName, OpenMode.Binary)
        ' FileGet on a string in Binary mode reads as many characters as the string already holds,
        ' so the buffer is sized to the file length first.
        LoadPlainText = Space(FileLen(strFolderAndFileName))
        FileGet(shtFile, LoadPlainText)
        On Error GoTo 0
        FileClose(shtFile)
        Exit Function

Err_catch_reading:
        On Error Resume Next
        FileClose(shtFile)
Err_catch:
        On Error GoTo 0
        LoadPlainText = ""
    End Function


    Public Function GetOrInsertChildElm(ByRef objParentElm As IXMLDOMElement, ByVal strChildName As String, Optional ByVal strAttName As String = "") As IXMLDOMElement

        Dim strAttFilter As String
        strAttFilter = ""

        GetOrInsertChildElm = Nothing
        If objParentElm Is Nothing Or strChildName = "" Then Exit Function

        If strAttName <> "" Then strAttFilter = "[@name='" & strAttName & "' or not(@name[.!=''])]"
        GetOrInsertChildElm = objParentElm.selectSingleNode(strChildName & strAttFilter)

        If GetOrInsertChildElm Is Nothing Then GetOrInsertChildElm = InsertElm(objParentElm, strChildName, False, Nothing, "", False)
        ' The name is written even on a reused child, so an unnamed match becomes named from here
        ' on.
        If strAttName <> "" Then GetOrInsertChildElm.setAttribute("name", strAttName)

    End Function


    Public Sub SetAttrib(ByRef objNode As IXMLDOMElement, ByRef strName As String, ByRef strValue As String)
        If objNode Is Nothing Then Exit Sub

        Call SetAttribute(objNode, strName, strValue)
    End Sub


    ''' <summary>
    ''' When strAttrValue is empty and strAlterAttrValue is not, the fallback is written instead:
    ''' value "" with fallback "0" stores "0". Returns False without writing when the node is
    ''' Nothing or not an element.
    ''' </summary>
    Public Function SetAttribute(ByRef objNode As IXMLDOMElement, ByRef strAttrName As String, ByRef strAttrValue As String, Optional ByRef strAlterAttrValue As String = "") As Boolean

        SetAttribute = False
        If objNode Is Nothing Then Exit Function
        If IsDBNull(objNode) Then Exit Function
        If objNode.nodeType <> DOMNodeType.NODE_ELEMENT Then Exit Function
        objNode.setAttribute(strAttrName, IIf(strAttrValue = "" And strAlterAttrValue <> "", strAlterAttrValue, strAttrValue))
        SetAttribute = True
    End Function


    ''' <summary>
    ''' Counts non-overlapping matches from left to right. After a hit the index jumps past the
    ''' match, so "aaaa" with "aa" gives 2, not 3. Returns 0 when either string is empty.
    ''' </summary>
    Public Function CountStringInstances(ByVal strExpression As String, ByRef strInstance As String) As Integer

        Dim shtLen As Short
        Dim intI As Integer


        If strExpression = "" Or strInstance = "" Then Exit Function

        shtLen = Len(strInstance)
        For intI = 1 To Len(strExpression) - shtLen + 1
            If Mid(strExpression, intI, shtLen) = strInstance Then
                CountStringInstances = CountStringInstances + 1
                ' Together with Next's own increment, this resumes the scan at the first character
                ' after the match.
                intI = intI + shtLen - 1
            End If
        Next

    End Function

    ''' <summary>
    ''' Returns the text of each node, with strDefault put in front at index 0 when it is non-empty.
    ''' Three nodes plus a default give four elements. An empty list with no default gives the
    ''' zero-length array declared as strArray(-1).
    ''' </summary>
    Public Function GetStringArrayByNodeList(ByRef objNodeList As IXMLDOMNodeList, Optional ByVal strDefault As String = "") As String()
        Dim strArray(-1) As String
        Dim shtStart As Short

        shtStart = 0
        If objNodeList.length > 0 Then
            ' The upper bound equals length when a default takes slot 0, and length-1 otherwise.
            ReDim Preserve strArray(objNodeList.length - IIf(strDefault <> "", 0, 1))
            If strDefault <> "" Then
                strArray(0) = strDefault
                shtStart = 1
            End If
            Dim intI As Short
            For intI = shtStart To UBound(strArray)
                strArray(intI) = objNodeList.Item(intI - shtStart).text
            Next

        ElseIf strDefault <> "" Then

            ReDim Preserve strArray(0)
            strArray(0) = strDefault

        End If

        GetStringArrayByNodeList = strArray
    End Function

    ''' <summary>
    ''' Every guard returns "". MSXML's getAttribute yields a null variant for an absent attribute,
    ''' which arrives here as DBNull.
    ''' </summary>
    Public Function GetAttribute(ByRef objNode As IXMLDOMElement, ByRef strAttrName As String) As String

        GetAttribute = ""
        If objNode Is Nothing Then Exit Function
        If IsDBNull(objNode) Then Exit Function
        If objNode.nodeType <> DOMNodeType.NODE_ELEMENT Then Exit Function
        If strAttrName = "" Then Exit Function
        If IsDBNull(objNode.getAttribute(strAttrName)) Then Exit Function
        GetAttribute = objNode.getAttribute(strAttrName)
    End Function


    ''' <summary>
    ''' Returns the string "true" or "false", not a Boolean. "true", "1", "yes" and either rpLang
    ''' value count as true. A missing attribute gives "false".
    ''' </summary>
    Public Function GetBoolAttr(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As String
        Dim blnReturn As Boolean
        Dim strLoAttr As String

        GetBoolAttr = GetAttribute(objElm, strAttrName)
        strLoAttr = LCase(GetBoolAttr)
        blnReturn = strLoAttr = "true" OrElse strLoAttr = "1" OrElse strLoAttr = "yes"
        blnReturn = blnReturn OrElse strLoAttr = rpLang("CReplicUtilities", 1, 2, 1, False, "", False)
        blnReturn = blnReturn OrElse strLoAttr = rpLang("CReplicUtilities", 1, 2, 2, False, "", False)
        If blnReturn Then
            GetBoolAttr = "true"
        Else
            GetBoolAttr = "false"
        End If

    End Function


    Public Function ConvAttrToBln(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As Boolean

        ConvAttrToBln = ConvStrToBln(GetAttribute(objElm, strAttrName))
    End Function


    ''' <summary>
    ''' All spaces are stripped before matching, so " y e s " becomes "yes" and gives True. Anything
    ''' unmatched, including "", gives False.
    ''' </summary>
    Public Function ConvStrToBln(ByVal strValue As String) As Boolean

        strValue = Replace(Trim(strValue), " ", "")
        strValue = LCase(strValue)
        Select Case strValue
            Case rpLang("CReplicUtilities", 1, 3, 1, False, "", False), "yes", "true", "1", "x"
                ConvStrToBln = True
            Case "a"
                ConvStrToBln = True
            Case Else
                ConvStrToBln = False
        End Select

    End Function


    Public Function ConvAttrToSng(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As Single

        ConvAttrToSng = ConvStrToSng(GetAttribute(objElm, strAttrName))
    End Function


    ''' <summary>
    ''' strValue is ByRef and is rewritten below, so a caller's variable comes back trimmed, with
    ''' spaces removed and dots turned into commas. Text containing a colon is parsed by CDate and
    ''' returned as an OLE Automation number. A time-only value such as "12:00" gives 0.5.
    ''' </summary>
    Public Function ConvStrToSng(ByRef strValue As String) As Single
        Dim strOnlyNumber As String

        If strValue = "" Then Exit Function

        If InStr(1, strValue, ":") > 0 Then
            ConvStrToSng = CDate(strValue).ToOADate
            Exit Function
        End If

        ' Dots become commas, so CSng relies on the current culture reading a comma as the decimal
        ' separator.
        strValue = Replace(Replace(Trim(strValue), " ", ""), ".", ",")
        strOnlyNumber = SelectOnlyDigits(strValue, True, False, True)
        ' The value is rejected with 0 whenever SelectOnlyDigits would change it. A lone comma is
        ' rejected as well.
        If strValue <> strOnlyNumber Then Exit Function
        If strValue = "" Then Exit Function
        If strValue = "," Then Exit Function

        Try
            ConvStrToSng = CSng(strValue)
        Catch ex As Exception
            ConvStrToSng = 0
        End Try

    End Function


    Public Function ConvAttrToDbl(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As Double

        ConvAttrToDbl = ConvStrToDbl(GetAttribute(objElm, strAttrName))
    End Function

    ''' <summary>
    ''' Follows the same rules as ConvStrToSng, including the ByRef rewrite of the caller's string,
    ''' but returns a Double.
    ''' </summary>
    Public Function ConvStrToDbl(ByRef strValue As String) As Double
        Dim strOnlyNumber As String

        If strValue = "" Then Exit Function

        If InStr(1, strValue, ":") > 0 Then
            ConvStrToDbl = CDate(strValue).ToOADate
            Exit Function
        End If

        strValue = Replace(Replace(Trim(strValue), " ", ""), ".", ",")
        strOnlyNumber = SelectOnlyDigits(strValue, True, False, True)
        If strValue <> strOnlyNumber Then Exit Function
        If strValue = "" Then Exit Function
        If strValue = "," Then Exit Function

        Try
            ConvStrToDbl = CDbl(strValue)
        Catch ex As Exception
            ConvStrToDbl = 0
        End Try

    End Function


    Public Function ConvAttrToDte(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String, Optional ByVal blnAddTime As Boolean = False) As Date
        ConvAttrToDte = PrepareDate(GetAttribute(objElm, strAttrName), blnAddTime)
    End Function
    Public Function ConvStrToDte(ByRef strValue As String, Optional ByVal blnAddTime As Boolean = False) As Date

        ConvStrToDte = PrepareDate(strValue, blnAddTime)
    End Function


    ''' <summary>
    ''' Normalizes a date to yyyy-MM-dd, with THH:mm:ss appended when blnAddTime is set, and returns
    ''' "" for any shape it does not accept. Date and time are split at "T" or the first space. A
    ''' colon within the first three characters, as in "8:30", counts as time-only: it gets date
    ''' 1900-01-01 when blnAddTime is set and returns "" otherwise.
    ''' </summary>
    Public Function PrepareDateStr(ByVal strInValue As String, Optional ByVal blnAddTime As Boolean = False) As String
        Dim strArr() As String
        Dim strDeli As String = ""
        Dim strTime As String = ""
        Dim shtI As Short
        Dim dtResult As Date
        Dim intHour As Integer
        Dim intMin As Integer
        Dim intSec As Integer

        strDeli = ""
        strTime = ""

        PrepareDateStr = ""

        If InStr(1, strInValue, ":") > 0 Then
            If InStr(1, strInValue, "T") > 0 Then
                If blnAddTime Then strTime = Split(strInValue, "T", 2)(1)
                strInValue = Split(strInValue, "T", 2)(0)
            ElseIf InStr(1, strInValue, " ") > 0 Then
                If blnAddTime Then strTime = Split(strInValue, " ", 2)(1)
                strInValue = Split(strInValue, " ", 2)(0)
            ElseIf InStr(1, strInValue, ":") < 4 Then
                If blnAddTime Then
                    strTime = strInValue
                    strInValue = "1900-01-01"
                Else
                    Exit Function
                End If
            Else
                Exit Function
            End If
        Else
            ' With no time part in the input, midnight is used.
            If blnAddTime Then strTime = "00:00:00"
        End If

        If Len(strInValue) > 10 Then Exit Function

        strInValue = Replace(Trim(strInValue), " ", "")
        ' Dotted day-first input is reversed and joined with dashes, so "5.3.2021" becomes
        ' "2021-3-5".
        If InStr(1, strInValue, ".") > 0 Then
            strArr = Split(strInValue, ".")
            strInValue = ""
            For shtI = UBound(strArr) To 0 Step -1
                strInValue = strInValue & strDeli & strArr(shtI)
                strDeli = "-"
            Next

        ElseIf Len(strInValue) = 5 And SelectOnlyDigits(strInValue, False, False, False) = strInValue Then
            dtResult = System.DateTime.FromOADate(CInt(strInValue))
            PrepareDateStr = Format(dtResult, "yyyy-MM-dd")
            Exit Function

        End If

        If Len(strInValue) < 6 Then Exit Function
        strArr = Split(strInValue, "-")
        If UBound(strArr) <> 2 Then Exit Function

        strInValue = ""
        ' A two-digit year starting with 0 to 2 gets the first two digits of the current year.
        ' Others get "19", so "85" becomes "1985". A three-digit year gets a leading "2".
        If Len(strArr(0)) = 2 Then
            If ConvStrToInt(Left(strArr(0), 1)) < 3 Then
                strInValue = Left(Year(Today), 2) & strArr(0)
            Else
                strInValue = "19" & strArr(0)
            End If
        ElseIf Len(strArr(0)) = 3 Then
            strInValue = "2" & strArr(0)
        Else
            strInValue = strArr(0)
        End If

        For shtI = 1 To 2
            ' Month and day are padded to two digits: "3" becomes "03". Right keeps only the last
            ' two characters, so "123" becomes "23".
            strInValue = strInValue & "-" & Right("00" & strArr(shtI), 2)
        Next

        If blnAddTime And strTime <> "" Then
            ' A fractional-seconds suffix is dropped. Adding "::" ensures strArr has at least
            ' three parts even when minutes or seconds are missing.
            strTime = SubstrBefore(strTime & ".", ".")
            strArr = Split(strTime & "::", ":")

            intHour = ConvertToInt(strArr(0))
            If intHour > 23 Or intHour < 0 Then
                strArr(0) = "00"
            Else
                ' Any component outside its range becomes "00", so hour 25 gives "00". Valid ones
                ' are padded through Right(n+100, 2), so 7 gives "07".
                strArr(0) = Right(intHour + 100, 2)
            End If

            intMin = ConvertToInt(strArr(1))
            If intMin > 59 Or intMin < 0 Then
                strArr(1) = "00"
            Else
                strArr(1) = Right(intMin + 100, 2)
            End If

            intSec = ConvertToInt(strArr(2))
            If intSec > 59 Or intSec < 0 Then
                strArr(2) = "00"
            Else
                strArr(2) = Right(intSec + 100, 2)
            End If

            strInValue = strInValue & "T" & strArr(0) & ":" & strArr(1) & ":" & strArr(2)
        End If

        PrepareDateStr = strInValue

    End Function


    ''' <summary>
    ''' Returns Nothing, which is Date.MinValue, when normalization yields "" or CDate rejects the
    ''' result, for example month 13. That value cannot be told apart from a real minimum date.
    ''' </summary>
    Public Function PrepareDate(ByVal strInValue As String, Optional ByVal blnAddTime As Boolean = False) As Date

        PrepareDate = Nothing
        strInValue = PrepareDateStr(strInValue, blnAddTime)

        If strInValue = "" Then Exit Function

        Try
            PrepareDate = CDate(strInValue)
        Catch ex As Exception
            PrepareDate = Nothing
        End Try
    End Function


    Public Function ConvAttrToInt(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As Short

        ConvAttrToInt = ConvStrToInt(GetAttribute(objElm, strAttrName))
    End Function

    ''' <summary>
    ''' intIndex must lie within the array's bounds. This function does not catch an out-of-range
    ''' index.
    ''' </summary>
    Public Function ConvArrItmToInt(ByRef strArray() As String, ByRef intIndex As Short) As Short

        ConvArrItmToInt = ConvStrToInt(strArray(intIndex))
    End Function

    ''' <summary>
    ''' Returns 0 for empty or rejected text and for values outside the Short range, so "40000"
    ''' gives 0.
    ''' </summary>
    Public Function ConvStrToInt(ByVal strValue As String) As Short

        ConvStrToInt = 0
        If strValue = "" Then Exit Function

        strValue = Replace(Trim(strValue), " ", "")
        strValue = Replace(strValue, ",", ".")

        If strValue = "" Then Exit Function
        ' Commas were turned into dots just above, so the value is cut at the first separator of
        ' either kind: "12,7" gives 12.
        strValue = Split(strValue, ".", 2)(0)

        If strValue = "" Then Exit Function

        If strValue <> SelectOnlyDigits(strValue, True, False, False) Then Exit Function

        Try
            ConvStrToInt = CShort(strValue)
        Catch ex As Exception
            ConvStrToInt = 0
        End Try

    End Function


    Public Function ConvAttrToLng(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As Integer

        ConvAttrToLng = ConvStrToLng(GetAttribute(objElm, strAttrName))
    End Function

    Public Function ConvAttrToLngLng(ByRef objElm As IXMLDOMElement, ByRef strAttrName As String) As Long

        ConvAttrToLngLng = ConvStrToLngLng(GetAttribute(objElm, strAttrName))
    End Function

    ''' <summary>
    ''' Uses the same parsing rules as ConvStrToInt but returns a 32-bit Integer.
    ''' </summary>
    Public Function ConvStrToLng(ByVal strValue As String) As Integer

        ConvStrToLng = 0
        If strValue = "" Then Exit Function

        strValue = Replace(Trim(strValue), " ", "")
        strValue = Replace(strValue, ",", ".")

        If strValue = "" Then Exit Function
        strValue = Split(strValue, ".", 2)(0)

        If strValue = "" Then Exit Function

        If strValue <> SelectOnlyDigits(strValue, True, False, False) Then Exit Function

        Try
            ConvStrToLng = CInt(strValue)
        Catch ex As Exception
            ConvStrToLng = 0
        End Try

    End Function

    ''' <summary>
    ''' Uses the same parsing rules as ConvStrToInt but returns a 64-bit Long.
    ''' </summary>
    Public Function ConvStrToLngLng(ByVal strValue As String) As Long

        ConvStrToLngLng = 0
        If strValue = "" Then Exit Function

        strValue = Replace(Trim(strValue), " ", "")
        strValue = Replace(strValue, ",", ".")

        If strValue = "" Then Exit Function
        strValue = Split(strValue, ".", 2)(0)

        If strValue = "" Then Exit Function

        If strValue <> SelectOnlyDigits(strValue, True, False, False) Then Exit Function

        Try
            ConvStrToLngLng = CLng(strValue)
        Catch ex As Exception
            ConvStrToLngLng = 0
        End Try

    End Function


    ''' <summary>
    ''' Appends strAdding and returns False only when it skips an empty string or a duplicate. The
    ''' duplicate check is case-insensitive. blnAsFirstRedim throws away the existing contents and
    ''' leaves a single element.
    ''' </summary>
    Public Function AddStringToArray(ByRef strArray() As String, ByRef strAdding As String _
                            , Optional ByRef blnNotAddDuplicity As Boolean = False _
                            , Optional ByRef blnOnlyNoneEmpty As Boolean = False _
                            , Optional ByRef blnAsFirstRedim As Boolean = False _
                            ) As Boolean
        Dim shtI As Integer

        AddStringToArray = False

        If strAdding = "" And blnOnlyNoneEmpty Then Exit Function

        Try
            If blnNotAddDuplicity Then
                For shtI = 0 To UBound(strArray)
                    If strArray(shtI) = strAdding Then Exit Function
                Next
            End If

            If blnAsFirstRedim Then
                ReDim strArray(0)
            Else
                ' Each append copies the whole array, so building a large array this way costs
                ' time that grows quadratically with its size.
                ReDim Preserve strArray(UBound(strArray) + 1)
            End If
            strArray(UBound(strArray)) = strAdding

            AddStringToArray = True
        Catch ex As Exception
            ' Reached when the array is Nothing and UBound throws. The array becomes a one-element
            ' array holding strAdding.
            ReDim strArray(0)
            strArray(0) = strAdding
            AddStringToArray = True
        End Try

    End Function

    ''' <summary>
    ''' Returns the first index whose value matches without regard to case, or -1. strArray must not
    ''' be Nothing, because UBound would throw here.
    ''' </summary>
    Public Function GetValueIndexInArray(ByRef strArray() As String, ByRef strValue As String) As Long
        Dim longI As Long

        For longI = 0 To UBound(strArray)
            If strValue = strArray(longI) Then
                GetValueIndexInArray = longI
                Exit Function
            End If
        Next

        GetValueIndexInArray = -1

    End Function


    ''' <summary>
    ''' Uses the same rules as AddStringToArray for Short values, with zero playing the role of the
    ''' empty string. When the array is Nothing, the error handler rebuilds it as a single element.
    ''' </summary>
    Public Sub AddIntegerToArray(ByRef intArray() As Short, ByRef intAdding As Short _
                            , Optional ByRef blnNotAddDuplicity As Boolean = False _
                            , Optional ByRef blnOnlyNoneZero As Boolean = False _
                            , Optional ByRef blnAsFirstRedim As Boolean = False _
                            )
        Dim shtI As Integer


        If intAdding = 0 And blnOnlyNoneZero Then Exit Sub

        On Error GoTo Err_catch

        If blnNotAddDuplicity Then
            For shtI = 0 To UBound(intArray)
                If intArray(shtI) = intAdding Then Exit Sub
            Next
        End If

        If blnAsFirstRedim Then
            ReDim intArray(0)
        Else
            ReDim Preserve intArray(UBound(intArray) + 1)
        End If

        intArray(UBound(intArray)) = intAdding
        Exit Sub

Err_catch:
        On Error GoTo 0

        ReDim intArray(0)
        intArray(0) = intAdding

    End Sub


End Class
