' Appends lines of text, optionally prefixed with a timestamp, to one text file, and can blank
' that file, using the VB file-number API. The target path lives in one field that is set only
' through the Destination property, which creates the file and any missing parent folders before
' accepting the path. AddLine and Clear can switch the target per call, and return False without
' writing when no target was accepted. Each call opens, writes and closes the file, so no handle
' stays open between calls.
Option Compare Text
Option Strict On
Class CDatTxtProtocol
#Region "In/Out Data Text Protocol"
    Private mstrDestin As String

#Region "以 Line 寫入"
    Public Function AddLine(ByRef strText As String, Optional ByRef blnNoneTimeStamp As Boolean = False, Optional ByVal strDestin As String = "") As Boolean
        Dim strTimeStamp As String = ""

        ' AddLine reassigns only when the path differs from the current one, compared
        ' case-insensitively under Option Compare Text, so repeated calls with the same path skip
        ' the existence check.
        If strDestin <> "" And Destination <> strDestin Then
            Destination = strDestin
        End If
        ' A failed Destination set leaves the field empty, so the default False is returned.
        If mstrDestin = "" Then Exit Function
        If blnNoneTimeStamp = False Then
            ' The prefix is a space, the date as yyyy-MM-dd, a space, 24-hour time, then two
            ' spaces.
            strTimeStamp = " " & Format(Today, "yyyy-MM-dd") & " " & Format(TimeOfDay, "HH:mm:ss") & "  "
        End If

        On Error GoTo ErrHandle
        Dim intFNr As Short
        intFNr = CShort(FreeFile())
        FileOpen(intFNr, mstrDestin, OpenMode.Append)
        PrintLine(intFNr, strTimeStamp & strText)
        FileClose(intFNr)
        On Error GoTo 0

        AddLine = True
        Exit Function
' On an I/O error the file number is closed quietly and False is returned.
ErrHandle:
        On Error Resume Next
        FileClose(intFNr)
        On Error GoTo 0

    End Function
#End Region

    Public Function Clear(Optional ByVal strDestin As String = "") As Boolean
        ' Unlike AddLine, Clear reassigns whenever a path is given, even if it is unchanged.
        If strDestin <> "" Then Destination = strDestin
        If mstrDestin = "" Then Exit Function

        On Error GoTo ErrHandle
        Dim intFNr As Short
        intFNr = CShort(FreeFile())
        ' Output mode truncates the file, and the PrintLine below leaves one empty line rather
        ' than a zero-length file.
        FileOpen(intFNr, mstrDestin, OpenMode.Output)
        PrintLine(intFNr, "")
        FileClose(intFNr)
        On Error GoTo 0

        Clear = True
        Exit Function
ErrHandle:
        On Error Resume Next
        FileClose(intFNr)
        On Error GoTo 0
    End Function

    Public Property Destination() As String
        Get
            Destination = mstrDestin
        End Get
        Set(ByVal Value As String)
            Dim intFNr As Short

            ' Cleared first so that any failure below leaves no destination.
            mstrDestin = ""

            If TxPDir(Value) = "" Then '檔案不存在
                ' A bare file name is created in the current directory; otherwise its folder chain
                ' must be built first.
                If RemoveFileNameProt(Value)(0) = "" OrElse MakeProtFolderWay(RemoveFileNameProt(Value)(0)) Then
                    On Error GoTo ErrHandle
                    intFNr = CShort(FreeFile())
                    FileOpen(intFNr, Value, OpenMode.Output)
                    FileClose(intFNr)
                    On Error GoTo 0
                    mstrDestin = Value
                End If

            Else
                mstrDestin = Value
            End If

            Exit Property
ErrHandle:
            On Error Resume Next
            FileClose(intFNr)

        End Set
    End Property

    Private Function MakeProtFolderWay(ByVal strFolderWay As String) As Boolean
        Dim strArys() As String
        Dim intPos As Short
        Dim strCheck As String

        strFolderWay = Trim(strFolderWay)
        If strFolderWay = "" Then
            Exit Function
        End If
        ' The trailing backslash is dropped so Split yields no empty last segment.
        If Right(strFolderWay, 1) = "\" Then
            strFolderWay = Mid(strFolderWay, 1, Len(strFolderWay) - 1)
        End If

        strArys = Split(strFolderWay, "\")
        ' The root segment, such as a drive, is never created; if Dir cannot find it, False is
        ' returned.
        If TxPDir(strArys(0), FileAttribute.Directory) = "" Then
            Exit Function
        End If

        strCheck = strArys(0)
        ' For example, "C:\a\b" splits into C:, a and b, then C:\a and C:\a\b are checked and
        ' created in that order.
        For intPos = 1 To CShort(UBound(strArys))
            strCheck = strCheck & "\" & strArys(intPos)

            If TxPDir(strCheck, FileAttribute.Directory) = "" Then
                On Error GoTo ErrHandle
                MkDir(strCheck)
                On Error GoTo 0
            End If
        Next intPos
        MakeProtFolderWay = True

        Exit Function
' A MkDir failure jumps here, leaving the result False.
ErrHandle:
    End Function

    Private Function RemoveFileNameProt(ByRef strWay As String, Optional ByRef blnCheckDot As Boolean = False) As String()
        Dim intPos, i As Short
        Dim strReturn(1) As String

        If IsNothing(blnCheckDot) Then
            blnCheckDot = False
        End If

        If Trim(strWay) = "" Then
            ' Splitting "," on "," gives two empty strings, so indexes 0 and 1 both exist.
            RemoveFileNameProt = Split(",", ",")
            Exit Function
        End If

        i = -1
        For intPos = 0 To CShort(Len(strWay) - 1)
            ' Scans from the end; for "C:\log\a.txt" the last backslash sits at position 7, giving
            ' folder "C:\log" and file "a.txt".
            Select Case Mid(strWay, Len(strWay) - intPos, 1)
                Case "."
                    blnCheckDot = False
                Case "\", "/"
                    If blnCheckDot Then
                        i = 0
                    Else
                        i = CShort(Len(strWay) - intPos)
                    End If
                    Exit For
            End Select
        Next intPos

        If i > 0 Then
            strReturn(0) = Left(strWay, i - 1)
            strReturn(1) = Right(strWay, Len(strWay) - i)
        ElseIf i < 0 AndAlso Not blnCheckDot Then
            strReturn(0) = ""
            strReturn(1) = strWay
        Else
            strReturn(0) = strWay
            strReturn(1) = ""
        End If
        RemoveFileNameProt = CType(strReturn.Clone, String())
    End Function

#Region "內部友善寫法定義"
    Public Function TxPDir(ByRef strPath As String, Optional ByRef vbFileAtt As FileAttribute = FileAttribute.Normal) As String
        ' Errors from Dir, such as an invalid path, give an empty result, which callers read as
        ' not found.
        On Error Resume Next
        TxPDir = Dir(strPath, vbFileAtt)
        On Error GoTo 0
    End Function

#End Region
#End Region

End Class
