Option Compare Text

Class CDatCSV
    'the class will do no conversion of strValue, INCLUDING STRONG FIELDS. For strong fields conversion is done in rpCDat
    '(strValue is delivered trimmed (!) from rpCDat, written trimmed to rpCDat)

    'the eliminator will change in a ','
    'we want to prevent that the delimiter string is a part of the eliminator string (LIKE '"',"' can simply be eliminated)
    'eliminator cannot occur in Load() when delimiter is unknown yet, and is not needed there
    Private mstrEliminator As String
    'standard delimiter should be ','
    Private mstrDelimiter As String
    'qualifiers not used in standard. Some people might want to use them. Uniqueness of Qualifier string and Delimiter string
    '(can simply be ';' not ';"')
    Private mstrQualifier As String
    'remember original destination
    Private mstrDestination As String
    
    'file line delimiter
    Private mstrLineDelim As String
    'to save memory options, the original file is not transformed in a big table, but a little array representing the 
    'actual line which is analyzed
    'the array (mstrLines) represents the individual lines of the original file
    Private mstrLines As String()
    'item number 8 (first list index = 0) of line 1 is intended to be line 1 item 8 (meaning if you regard the top-left corner
    'of your file as origin, than the x value of the point is 8 and the y value is 1, so it's confusing to read the rows from top to bottom)
    Private mstrFirstLine As String()
    'the array (mstrItems) represents the items of the actual line
    Private mstrItems As String()
    'the load process cleans all variables; Save() doesn't clean the vars
    Private mblnLoaded As Boolean
    'actual line index
    Private mlngActualLine As Long
    ''to save memory reasons, changes in the line are not synchronized with the stored line
    'until the line changes, then the stored line is synchronized (first line saved if necessary, then changed line is displayed,
    'finally the new line index is remembered) or if the file is saved
    Private mblnWasLineChanged As Boolean
    
    Private mblnWasFileChanged As Boolean
    Private mstrError As String
    
    Public Function Load(ByRef strDestination As String, Optional ByRef blnIgnoreLastEmptyLine As Boolean = False) As Boolean
        Dim strFile As String
        Dim lngUb As Long

        'no readonly access -------------------------------------------------------------------------
        '?could occur that the file is the last file of the designated archive
        'if file is open, no changes possible
        'no skip on error, so that the caller knows if the file was correctly read
        If IsNothing(blnIgnoreLastEmptyLine) Then
            blnIgnoreLastEmptyLine = False
        End If
        strFile = rpU.LoadPlainText(strDestination)
        ' An empty result leaves earlier lines, items and Loaded untouched.
        If strFile = "" Then
            mstrError = ftLang("CDat", 1, 1, 1, False)

        Else
            'save the destination
            mstrDestination = strDestination

            'determine mstrLineDelim
            If InStr(strFile, vbCrLf) > 0 Then
                mstrLineDelim = vbCrLf
            ElseIf InStr(strFile, vbLf) > 0 Then
                mstrLineDelim = vbLf
            ElseIf InStr(strFile, vbCr) > 0 Then
                mstrLineDelim = vbCr
            Else
                ' A file with no line break is loaded as one line; vbCrLf is used when lines are joined.
                mstrLineDelim = vbCrLf
            End If

            'split the string to the lines
            'split() returns a 0-based array
            mstrLines = Split(strFile, mstrLineDelim)

            'the field could have 0 items (eg only 1 delimiter, 1 delimiter and 1 id)
            'the diskfile could have a empty line at bottom -> checked if the last line is empty (last line empty if diskfile end with line delimiter)
            'we don't check fo a empty first line (if diskfile beginns with a line delimiter)
            lngUb = UBound(mstrLines)
            If blnIgnoreLastEmptyLine And lngUb > 0 Then
                If mstrLines(lngUb) = "" Then
                    ' Split with a count of lngUb keeps the trailing delimiter in the last
                    ' element, which the next line then cuts off. Example with vbLf: "a" & vbLf &
                    ' "b" & vbLf first splits to {"a", "b", ""} with lngUb = 2. The second split
                    ' gives {"a", "b" & vbLf}, and the cut leaves {"a", "b"}. Only one trailing
                    ' empty line is dropped: "a" & vbLf & vbLf ends as {"a", ""}.
                    mstrLines = Split(strFile, mstrLineDelim, lngUb)
                    'strip the trailing line delimiter
                    mstrLines(lngUb - 1) = Left(mstrLines(lngUb - 1), Len(mstrLines(lngUb - 1)) - Len(mstrLineDelim))
                End If
            End If

            'by definition, there is always an actual line (the first) (even in case of empty file)
            PrepareFirstLineItems()
            'for better performance always initialize line items (first)
            PrepareLineItems(mstrLines(0))
            ''the variables of the actual line are synchronized with the content of the first line
            ''and so the FileChanged check should start with False
            mblnWasLineChanged = False
            ' The lines now match the file, so nothing is pending.
            mblnWasFileChanged = False
            'the actual line is the first (we don't need to save on disk if pointer moves from first line 0 to 0 ,-)
            mlngActualLine = 0

            'object is loaded
            mblnLoaded = True

            Load = True
        End If
    End Function

    Public Function Save(Optional ByRef strDestination As String = "") As Boolean
    'at present time always Ok

        'if no name assigned, use the file name where saved
        If IsNothing(strDestination) Then
            strDestination = ""
        End If

        'if no name assigned, use the file name where saved
        If (strDestination = "") Then
            ' strDestination is ByRef, so a caller passing an empty variable gets the stored
            ' destination written back into it.
            strDestination = mstrDestination
        End If

        If strDestination = "" Then
            mstrError = ftLang("CDat", 1, 2, 1, False)
        Else
            ' Pending item edits of the actual line are merged into mstrLines first; otherwise the
            ' join below would write the old line.
            SaveActLineInCaseOfNeed()

            If Not rpU.SavePlainText(strDestination, Join(mstrLines, mstrLineDelim)) Then
                mstrError = ftLang("CDat", 1, 3, 1, False) & strDestination & "'."
            Else
                'all changes are written to disk
                mblnWasLineChanged = False
                mblnWasFileChanged = False

                'save was ok
                Save = True
            End If
        End If
    End Function

    Public Property ActualLineIndex() As Long
        Get
            ActualLineIndex = mlngActualLine
        End Get
        Set(ByVal lngNew As Long)
            If lngNew <> mlngActualLine Then
                ' The pending line is written to the old index before mlngActualLine moves.
                SaveActLineInCaseOfNeed()

                ' An index outside 0 to LinesCount - 1 throws here. The old line is already saved
                ' by then, and the index stays unchanged.
                PrepareLineItems(mstrLines(lngNew))
                mlngActualLine = lngNew
            End If
        End Set
    End Property

    Public ReadOnly Property LinesCount() As Long
        Get
            LinesCount = UBound(mstrLines) + 1
        End Get
    End Property

    ''' <summary>
    ''' Short: more than 32767 items throws an OverflowException.
    ''' </summary>
    Public ReadOnly Property ItemsCount() As Short
        Get
            ItemsCount = UBound(mstrItems) + 1
        End Get
    End Property

    'if line was changed, but still not written to disk
    Public ReadOnly Property NeedToSave() As Boolean
        Get
            NeedToSave = mblnWasFileChanged
        End Get
    End Property

    Public ReadOnly Property LineIsEmpty() As Boolean
        Get
            ' Reads the stored line, so unsaved item edits of the actual line are not seen. A line
            ' added by AddLine holds Nothing and counts as empty here.
            If mstrLines(mlngActualLine) = "" Then
                LineIsEmpty = True
            End If
        End Get
    End Property

    Public ReadOnly Property Loaded() As Boolean
        Get
            Loaded = mblnLoaded
        End Get
    End Property

    Public Property Delimiter() As String
        Get
            Delimiter = mstrDelimiter
        End Get
        Set(ByVal strNew As String)
            ' Empty falls back to ";". Items already parsed keep the old split; only lines
            ' prepared after the change use the new delimiter.
            If strNew = "" Then
                mstrDelimiter = ";"
            Else
                mstrDelimiter = strNew
            End If
            ' Keeps eliminator and delimiter different so a replaced delimiter cannot reappear in
            ' the joined line. Setting "," moves the eliminator from "," to ";".
            If mstrDelimiter = mstrEliminator Then
                If mstrDelimiter = ";" Then
                    mstrEliminator = ","
                Else
                    mstrEliminator = ";"
                End If
            End If
        End Set
    End Property

    Public Property Qualifier() As String
        Get
            Qualifier = mstrQualifier
        End Get
        Set(ByVal strNew As String)
            ' Only the first non-blank char is kept. An empty qualifier turns quoting off, since
            ' no single char equals it.
            mstrQualifier = Left(Trim(strNew), 1)
        End Set
    End Property

    Public Property sError() As String
        Get
            sError = mstrError
        End Get
        Set(ByVal strNew As String)
            mstrError = strNew
        End Set
    End Property

    Public ReadOnly Property Destination() As String
        Get
            Destination = mstrDestination
        End Get

    End Property

    Public ReadOnly Property FileName() As String
        Get
            FileName = ""
            If mstrDestination = "" Then
                Exit Property
            End If
            FileName = rpU.RemoveFileName(mstrDestination, False)(1)

        End Get
    End Property

    Public ReadOnly Property Folder() As String
        Get
            Folder = ""
            If mstrDestination = "" Then
                Exit Property
            End If

            Folder = rpU.RemoveFileName(mstrDestination, False)(0)
        End Get
    End Property

    'if line was changed and not written to disk, than write before line change
    Private Sub SaveActLineInCaseOfNeed()
        If mblnWasLineChanged = True Then
            mstrLines(mlngActualLine) = JoinSpecial(mstrItems)
            'all changes are written to disk
            mblnWasLineChanged = False
        End If
    End Sub

    Public Function GetLineItem(ByRef intIndex As Short) As String
        ' An index out of range returns "", the same as an empty field; compare with ItemsCount to
        ' tell them apart.
        If intIndex > UBound(mstrItems) Or intIndex < 0 Then
            GetLineItem = ""
            Exit Function
        End If
        'eliminator or delimiter can't be in compare mode because the caller has no possibility to check this
        '-> write strValue with same eliminator and delimiter substitution back to table
        GetLineItem = mstrItems(intIndex)
    End Function

    Public Sub SetLineItem(ByRef intIndex As Short, ByRef strValue As Object)
        ' An index out of range is ignored silently; call AddItem first to extend the line.
        If intIndex > UBound(mstrItems) Or intIndex < 0 Then
            'maybe memory trouble (individual assignment, then redim) would be worse then error
            'so out of bound error is fired only in externally visible GetItem function
            Exit Sub
        End If
        'no cleaning of qualifier and delimiter, for reason see GetItem

        'cast required because if declared as Object the string can't be assigned
        mstrItems(intIndex) = CStr(strValue)
        'remember that line needs to be save if changed line index or when a save of the file is requested
        mblnWasLineChanged = True
        'in this case the file changed too
        mblnWasFileChanged = True
    End Sub

    Public Sub SetLineString(ByRef strLineContent As String)
        mstrItems = SplitSpecial(strLineContent)
        mblnWasLineChanged = True
        mblnWasFileChanged = True

        'after the changes of the field the attributes must be reprepared to manage changes
        PrepareFirstLineItems()
    End Sub

    'note: even if there is no first line, or if the first line is empty, the fielddefinition
    'will return at least 1 zero-based empty item
    Public Function GetFirstLineItem(ByRef intIndex As Short) As String
        Try
            'eliminator or delimiter can't be in compare mode because the caller has no possibility to check this
            '-> write strValue with same eliminator substitution back to table
            GetFirstLineItem = mstrFirstLine(intIndex)
        Catch exc As Exception
            GetFirstLineItem = ""
        End Try
    End Function


    Public Sub SetFirstLineItem(ByRef intIndex As Short, ByRef strValue As String)
        If intIndex > UBound(mstrFirstLine) Or intIndex < 0 Then
            'maybe memory trouble (individual assignment, then redim) would be worse then error
            'so out of bound error is fired only in externally visible GetItem function
            Exit Sub
        End If
        'no cleaning of qualifier and delimiter, for reason see GetItem
        mstrFirstLine(intIndex) = strValue
        mstrLines(0) = JoinSpecial(mstrFirstLine)
        If mlngActualLine = 0 Then PrepareLineItems(mstrLines(0))
        'first line changed, all other lines will be changed
        'remember that line needs to be save if changed line index or when a save of the file is requested
        mblnWasLineChanged = True
        'in this case the file changed too
        mblnWasFileChanged = True

        'after the changes of the field the attributes must be reprepared to manage changes
        PrepareFirstLineItems()
    End Sub

    'here the analogy is broke because this is rather only a feature for the VB programmer
    Public Sub SetFirstLineString(ByRef strLineContent As String)
        'the delimiter cannot be known a priori, so SplitSpecial must be called
        mstrFirstLine = SplitSpecial(strLineContent)
        mstrLines(0) = strLineContent
        If mlngActualLine = 0 Then PrepareLineItems(mstrLines(0))
        mblnWasLineChanged = True
        mblnWasFileChanged = True

        'after the changes of the FirstLine the attributes must be reprepared to manage changes
        PrepareFirstLineItems()
    End Sub

    Public Function Lines(ByRef lngIndex As Long) As String
        ' Unlike Items and GetLineItem, an invalid index throws here.
        Lines = mstrLines(lngIndex)
    End Function

    Public Function Items(ByRef intIndex As Short) As String
        'no cleaning of qualifier and delimiter, for reason see GetItem

        Try
            Items = mstrItems(intIndex)
        Catch
            'intIndex > UBound, do not throw errors to outside
            Items = ""
        End Try
    End Function

    Public Function NextLine() As Boolean
        ' At the last line this returns False and nothing moves. The current line is saved before
        ' the index changes.
        If mlngActualLine < UBound(mstrLines) Then
            'actualLine is synchronized with the original line, this line could be written now to disk
            SaveActLineInCaseOfNeed()

            'prepare the new line
            PrepareLineItems(mstrLines(mlngActualLine + 1))
            mlngActualLine = mlngActualLine + 1
            NextLine = True
        End If
    End Function

    Public Function PreviousLine() As Boolean
        ' At the first line this returns False and nothing moves.
        If mlngActualLine > 0 Then
            'actualLine is synchronized with the original line, this line could be written now to disk
            SaveActLineInCaseOfNeed()

            PrepareLineItems(mstrLines(mlngActualLine - 1))
            mlngActualLine = mlngActualLine - 1
            PreviousLine = True
        End If
    End Function

    Public Sub AddLine()
        'the new line will be not ''synchronized'' with the original file, this is done when changing the
        'line position; this is desired by performance (on the long run it makes no difference if 100 changes of
        'a line are made, and the writing to the disk is done only at the end or for each change of the line position)
        ReDim Preserve mstrLines(UBound(mstrLines) + 1)

        'the new line will be the actual line
        ActualLineIndex = UBound(mstrLines)
        ' Replaces the items prepared by the setter with one empty item, the same shape an empty
        ' line gets.
        mstrItems = Split("", " ")
    End Sub

    Public Function AddItem() As Short
        ' The new item is Nothing rather than "" until set; JoinSpecial writes it empty.
        ReDim Preserve mstrItems(UBound(mstrItems) + 1)

        'return the index of last item (-> the added index)
        AddItem = UBound(mstrItems)
    End Function

    Private Sub PrepareLineItems(ByRef strLine As String)
        'line could be empty (has 0 columns, then the default value
        'of 1 column is empty "")
        If strLine = "" Then
            ReDim mstrItems(0)
            mstrItems(0) = ""
        Else
            mstrItems = SplitSpecial(strLine)
        End If
    End Sub

    Private Sub PrepareFirstLineItems()
        'line could be empty (has 0 columns, then the default value of 1 column is "")
        If mstrLines(0) = "" Then
            ReDim mstrFirstLine(0)
            mstrFirstLine(0) = ""
        Else
            mstrFirstLine = SplitSpecial(mstrLines(0))
        End If
    End Sub

    ''' <summary>
    ''' Parses one line in a single left-to-right pass, and a doubled qualifier inside a quoted
    ''' field stands for one qualifier. Example with qualifier " and delimiter ;: "a""b";c gives
    ''' {a"b, c}.
    ''' </summary>
    Public Function SplitSpecial(ByRef strValue As String) As String()
        ' An upper bound of -1 gives a zero-length array, so an empty input returns no items at
        ' all. PrepareLineItems, by contrast, keeps one "" item.
        Dim strResult(-1) As String
        Dim lngLennDelimiter As Long
        Dim lngLenOfValue As Long
        Dim blnIsInString As Boolean
        Dim blnCreateNewPos As Boolean
        Dim blnPosEnds As Boolean
        Dim blnIsQualifier As Boolean
        Dim blnIsDelimiter As Boolean
        Dim lngQuaPos As Long
        Dim lngLastQuaPos As Long
        Dim lngP As Long
        Dim lngPosEnd As Long

        If strValue = "" Then
            Return strResult
        End If

        ReDim Preserve strResult(UBound(strResult) + 1)
        'create the items array by parsing from left to right in one cycle
        lngLennDelimiter = Len(mstrDelimiter)
        lngLenOfValue = Len(strValue)

        'qualifier is present, but already hidden after delimiter
        blnIsInString = False
        'the last index of this item is already calculated, item will be
        'created and the pointer will be placed to next field
        blnCreateNewPos = False
        'field value saved
        blnPosEnds = False
        'check qualifier calculated if field created and the pointer shifts to next field
        blnIsQualifier = False
        'check delimiter calculated if field created and the pointer shifts to next field
        blnIsDelimiter = False
        'index of the closing qualifier of the actual field
        '0 if no closing qualifier was found yet
        lngQuaPos = 0
        'note: the content between qualifiers could be empty
        'this don't change anything in this aproach
        'start index of the value of the actual field
        lngLastQuaPos = 0
        'counter to the actual index
        lngP = 0

        'begin with first character (qualifier or delimiter or text nor not text ...)
        While lngP < lngLenOfValue
            'no qualifier expected or qualifier was calculated
            If (Not blnIsInString) And (lngLastQuaPos = lngP) Then
                'check for a qualifier at begining position
                If strValue.Substring(lngP, 1) = mstrQualifier Then
                    'set pos to the value start
                    'value start (data index)
                    lngLastQuaPos = lngP + 1
                    'no other qualifier without delimiter can occur
                    blnIsInString = True
                End If
            'qualifier was calculated
            Else
                'preliminary end of item is reached
                If blnIsInString Then
                    ' With Option Compare Text this = ignores case, so a letter used as qualifier
                    ' or delimiter matches both cases.
                    If strValue.Substring(lngP, 1) = mstrQualifier Then
                        'field end is reached
                        If lngLenOfValue <= lngP + 1 Then
                            'set preliminary end
                            lngQuaPos = lngP
                            'no other qualifier without delimiter can occur
                            blnIsInString = False
                        'not the last char in string and the next char is still a qualifier
                        ElseIf strValue.Substring(lngP + 1, 1) = mstrQualifier Then
                            'qualifier is shifted to next posiion
                            lngP = lngP + 1
                            'change now at the escaping qualifier
                            blnIsQualifier = True
                        Else
                            'set preliminary end
                            lngQuaPos = lngP
                            'no other qualifier without delimiter can occur
                            blnIsInString = False
                        End If
                    End If
                End If
            End If
        
            'this check after qualifier checks, otherwide there is a bug at the beginning
            blnIsDelimiter = Not blnIsInString
            ' Keeps Substring from reading past the end when a multi-char delimiter would overrun
            ' the line.
            If blnIsDelimiter Then blnIsDelimiter = (lngP + lngLennDelimiter) <= lngLenOfValue
            'current char is last char of string or begin of delimiter string or not delimiter
            If blnIsDelimiter Then blnIsDelimiter = (strValue.Substring(lngP, lngLennDelimiter) = mstrDelimiter)

            ' Delimiters are only tested outside qualifiers. An unclosed qualifier therefore makes
            ' the rest of the line one field: with qualifier " the input "a;b gives a;b.
            If blnIsDelimiter Then
                'end of the field is at least the actual position - 1
                lngPosEnd = lngP - 1
                'if qualifier was calculated set to the index before qualifier
                If lngQuaPos > 0 Then lngPosEnd = lngQuaPos - 1
                'field end calculated
                blnCreateNewPos = True
                'new item will be created after this field
                blnPosEnds = True
            'end of last field determined if end of string
            ElseIf (lngP + 1) = lngLenOfValue Then
                'the last char in string is the end of the field
                lngPosEnd = lngP
                'if qualifier was calculated set to the index before qualifier
                If lngQuaPos > 0 Then lngPosEnd = lngQuaPos - 1
                'field end calculated
                blnCreateNewPos = True
                'no new item is created after the last field
                blnPosEnds = False
            Else
                blnCreateNewPos = False
            End If

            'field end calculated
            'pos must be assigned
            If blnCreateNewPos Then
                ' The value ends before the closing qualifier, so text between it and the next
                ' delimiter is dropped: "ab"x;c gives ab. A qualifier only counts as the very
                ' first char of a field; after a leading space it stays part of the value.
                If lngLastQuaPos <= lngPosEnd Then
                    If blnIsQualifier Then
                        'each double char is replaced by 1 char of the string
                        strResult(UBound(strResult)) = Replace(strValue.Substring(lngLastQuaPos, lngPosEnd - lngLastQuaPos + 1), mstrQualifier & mstrQualifier, mstrQualifier, 1, -1, CompareMethod.Text)
                        ' Cleared for each field, so only fields that held a doubled qualifier go
                        ' through Replace.
                        blnIsQualifier = False
                    Else
                        strResult(UBound(strResult)) = strValue.Substring(lngLastQuaPos, lngPosEnd - lngLastQuaPos + 1)
                    End If
                Else
                    'eg: empty string is provided, or field between first and second delimiter is parsed
                    'empty string for that field is created after the first delimiter
                    strResult(UBound(strResult)) = ""
                End If

                'the field value was selected and the position is incremented
                If blnPosEnds Then
                    'an additional field is created
                    ReDim Preserve strResult(UBound(strResult) + 1)
                    blnPosEnds = False
                    'actual field is closed, the next index is the first index of next field
                    lngP = lngP + lngLennDelimiter - 1
                    lngLastQuaPos = lngP + 1
                    ' Reset so that the next field, if unquoted, does not end at the previous
                    ' field's closing qualifier.
                    lngQuaPos = 0
                End If
            End If
            'next test field
            lngP = lngP + 1
        End While

        ' A line ending in the delimiter, such as "a;", returns {"a", Nothing}. The slot added
        ' after the last delimiter is never assigned.
        Return strResult
    End Function

    ''' <summary>
    ''' Builds one line from items; only values containing the delimiter are quoted or altered.
    ''' </summary>
    Public Function JoinSpecial(ByRef strArray As String()) As String
        Dim blnOmitQualifier As Boolean
        Dim strSepArray() As String
        Dim i As Long

        blnOmitQualifier = (mstrQualifier <> "")
        JoinSpecial = ""
        If strArray Is Nothing Then
            Exit Function
        End If
        'need to check upper bound
        If UBound(strArray) < 0 Then
            Exit Function
        End If
        'not all item could have special chars

        ReDim strSepArray(UBound(strArray))
        For i = 0 To UBound(strArray)
            If strArray(i) Is Nothing Then
                ' Nothing items, such as the one left after a trailing delimiter, become "" in the
                ' passed array itself, not only in the output.
                strArray(i) = ""
            End If
            'has special char
            If strArray(i).IndexOf(mstrDelimiter) >= 0 Then
                'qualifier selected and string has special char
                If blnOmitQualifier Then
                    strSepArray(i) = mstrQualifier & Replace(strArray(i), mstrQualifier, mstrQualifier & mstrQualifier, 1, -1, CompareMethod.Text) & mstrQualifier
                Else
                    'no qualifier selected, but field content has special char
                    strSepArray(i) = Replace(strArray(i), mstrDelimiter, mstrEliminator, 1, -1, CompareMethod.Text)
                End If
            'hasn't special char
            Else
                strSepArray(i) = strArray(i)
            End If
        Next i

        JoinSpecial = Join(strSepArray, mstrDelimiter)

    End Function

    ''' <summary>
    ''' Late-bound: the object needs a readable and writable sError. The source is cleared so its
    ''' error is taken over once, and an empty source also clears this object's error.
    ''' </summary>
    Private Function WasReadAnError(ByRef Object_Renamed As Object) As Boolean
        mstrError = CStr(Object_Renamed.sError)
        Object_Renamed.sError = ""
        If mstrError <> "" Then
            WasReadAnError = True
        End If
    End Function

    Private Sub AdoptError(ByRef Object_Renamed As Object)
        mstrError = CStr(Object_Renamed.sError)
        Object_Renamed.sError = ""
    End Sub

    Private Sub Class_Initialize_Renamed()
        'initialized if used by some read functions (active read access without loading file)
        'primary called only if load aborts with an error or save is used without load
        mstrEliminator = ","
        mstrDelimiter = ";"
        mstrQualifier = ""
        'prepared by default if used by some read functions
        'and for better performance
        'in other cases prepared only when actual line index is changed
        mstrLines = Split("", " ")
        mstrFirstLine = Split("", " ")
        mstrItems = Split("", " ")
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

End Class
