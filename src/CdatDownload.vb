' Downloads files through one WebClient, either one at a time or from an array of "url|path"
' strings. DownloadFileList splits each entry and calls DownloadFile, counting failures in a field
' exposed by ErrorsCount. DownloadFile stores details of a failure in a Refs structure read
' through ErrorRefs. Both values live in the instance across calls, so they describe the latest
' list or the latest recorded failure only.
Option Compare Text

Imports System.Net

Friend Class CdatDownload
    '
    'http://www.codeproject.com/Tips/619177/Download-File-From-Internet-Vb-net
    '
    Private mwebClient As New WebClient()
    ''' <summary>
    ''' Reset at the start of each DownloadFileList; direct DownloadFile calls leave it unchanged.
    ''' </summary>
    Private mlngErrCounter As Long
    ''' <summary>
    ''' Holds only the most recent recorded failure and is not cleared on success, so it can
    ''' describe an earlier call.
    ''' </summary>
    Private mErrorRefs As Refs

    Public Structure Refs
        Dim fromURL As String
        Dim toFilePath As String
        Dim description As String
    End Structure
    '
    ' ========================================================================
    '   download files from list of strings
    '       "|" separates Url from local path
    ' ========================================================================
    '
    Public Function DownloadFileList(ByRef strFromUrlsToFilePaths() As String, Optional blnSkipErrors As Boolean = False) As Boolean
        '
        Dim lngCounter As Long
        '
        DownloadFileList = False
        mlngErrCounter = 0
        '
        For lngCounter = 0 To UBound(strFromUrlsToFilePaths)
            ' Each entry is split at "|" into the source URL and the destination path.
            Dim strSrcUrl As String = RpTransfer.rpU.SubstrBefore(strFromUrlsToFilePaths(lngCounter), "|")
            Dim strDstPath As String = RpTransfer.rpU.SubstrAfter(strFromUrlsToFilePaths(lngCounter), "|")
            ' An entry whose URL or path comes out empty makes DownloadFile return False and is
            ' counted as a failure.
            If Not DownloadFile(strSrcUrl, strDstPath) Then
                mlngErrCounter = mlngErrCounter + 1
                ' When errors are skipped, the list succeeds if at least one entry downloaded:
                ' with 3 entries and 2 failures 3 > 2 gives True, with 3 failures it gives False.
                If Not blnSkipErrors Then
                    ' Without blnSkipErrors the first failure returns False at once and later
                    ' entries are not attempted.
                    Exit Function
                End If
            End If
        Next
        '
        DownloadFileList = UBound(strFromUrlsToFilePaths) + 1 > mlngErrCounter
        '
    End Function
    '
    ' ========================================================================
    '   download a file
    '       return true if completed
    ' ========================================================================
    '
    Public Function DownloadFile(ByRef strFromUrl As String, ByRef strToFilePath As String) As Boolean
        '
        DownloadFile = False
        ' Empty input fails immediately without touching ErrorRefs.
        If strFromUrl = "" Or strToFilePath = "" Then
            Exit Function
        End If
        ' A failed folder check only records a note; the download is still attempted, and a
        ' download exception overwrites that note.
        If Not RpTransfer.rpU.MakeFolderWay(strToFilePath, False, True) Then
            With mErrorRefs
                .fromURL = ""
                .toFilePath = strToFilePath
                .description = "Unavailable target folder."
            End With
        End If
        Try
            ' A synchronous call; any exception it raises is caught below and becomes a False
            ' result.
            mwebClient.DownloadFile(strFromUrl, strToFilePath)
            DownloadFile = True
        Catch ex As Exception
            With mErrorRefs
                .fromURL = strFromUrl
                .toFilePath = strToFilePath
                ' ToString keeps the exception type, message and stack trace rather than just the
                ' message.
                .description = ex.ToString
            End With
        End Try
    End Function

    Public ReadOnly Property ErrorRefs() As Refs
        Get
            ' Refs is a structure, so the caller receives a copy that later failures do not
            ' change.
            Return mErrorRefs
        End Get
    End Property
    '
    ' ========================================================================
    ' ========================================================================
    '
    Public ReadOnly Property ErrorsCount() As Long
        Get
            Return mlngErrCounter
        End Get
    End Property


End Class
