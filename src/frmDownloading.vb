Option Compare Text

Public Class frmDownloading
    Private mobjDownload As CdatDownload = New CdatDownload
    Private mblnSkipErrors As Boolean = False
    Private mblnActivated As Boolean = False
    Private mblnDownloadedAll As Boolean
    Private mstrTheLastError As String = ""
    'METHODS

    Private Sub frmDownloading_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        ' Activated fires again whenever the form regains focus, including during DoEvents and
        ' after the MsgBox closes, so this flag keeps the download from starting twice.
        If mblnActivated Then
            Exit Sub
        End If
        'moving the guts of frmDownloading here because it must run after the INSTALLED form has been unloaded - otherwise the_UserChanged event in nRp.frmInstalled is called while the users table has a user on it,
        'then when the primary key record is deleted, the _UserChanged event isn't raised and the tb_user_textbox stays the same, (appearing not to change from user 1 to user 2 in this case)...

        Dim blnSkipErrors As Boolean

        mblnActivated = True
        blnSkipErrors = mblnSkipErrors
        If DoDownloadAndRemove(blnSkipErrors) = False Then
            MsgBox(mstrTheLastError)
        End If
        mblnActivated = False
        Me.Close()
    End Sub
    Private Sub frmDownloading_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Visible = True
        Application.DoEvents()
        'moving the guts of frmDownloading to Activated because the form must be on the screen so the progress bar is seen
    End Sub

    Public Function DoDownloadAndRemove(Optional blnSkipErrors As Boolean = False) As Boolean
        Dim blnThisUpdateOnly As Boolean
        Dim intNumberOfErrors As Long = 0
        Dim lngCurPgBarPosn As Long = 0
        Dim lngCurPgBarPrctg As Long = 0

        DoDownloadAndRemove = False
        intNumberOfErrors = 0
        prgStatus.Value = 0
        prgStatus.Visible = True
        Dim sngPosPerItem As Single
        mblnDownloadedAll = False
        ' Both lists share one 0-100 bar. For example, 3 downloads and 1 removal give 25 per item.
        ' With no items, 100 avoids a division by zero.
        If mstrFileList.Length + mstrFRmvList.Length = 0 Then
            sngPosPerItem = 100
        Else
            sngPosPerItem = 100 / (mstrFileList.Length + mstrFRmvList.Length)
        End If

        'download the files
        For loopDown As Long = 0 To UBound(mstrFileList)
            ' Each entry is split at "|": the text before the first bar is the source URL, the
            ' text between bars is the local path, and the text after the last bar is a tag.
            ' Entries tagged "establish" or "custom" are skipped when the local file already
            ' exists.
            If rpU.SubstrAfterLast(mstrFileList(loopDown), "|") = "establish" OrElse rpU.SubstrAfterLast(mstrFileList(loopDown), "|") = "custom" Then
                blnThisUpdateOnly = (rpU.MyDir(rpU.SubstrBetween(mstrFileList(loopDown), "|"), FileAttribute.Normal) <> "")
            Else
                blnThisUpdateOnly = False
            End If
            If Not blnThisUpdateOnly Then
                If mobjDownload.DownloadFile(rpU.SubstrBefore(mstrFileList(loopDown), "|"), rpU.SubstrBetween(mstrFileList(loopDown), "|")) = False Then
                    mstrTheLastError = "Download error. " + mobjDownload.ErrorRefs.description + " (from URL: " + mobjDownload.ErrorRefs.fromURL + " to file: " + mobjDownload.ErrorRefs.toFilePath
                    intNumberOfErrors += 1
                    ' Jumping out skips the removals, leaves the progress bar visible and
                    ' DownloadedAll False, and returns False.
                    If Not blnSkipErrors Then GoTo end_download
                End If
            End If
            'update the progress bar
            lngCurPgBarPosn = Math.Round(sngPosPerItem * loopDown, 0)
            'have moved up the update from the end of this loop -- collect each of the numbers first, then the sngPosPerItem
            If lngCurPgBarPrctg < lngCurPgBarPosn Then
                ' The position is taken from the index before the item, so the first item shows 0.
                ' The bar only moves forward.
                lngCurPgBarPrctg = lngCurPgBarPosn
                prgStatus.Value = lngCurPgBarPosn
                Application.DoEvents()
            End If
        Next
        'remove all lines with issues, now loaded in the frmDownloading.mstrFRmvList
        For loopDown As Long = 0 To UBound(mstrFRmvList)
            ' Removal results are not counted as errors.
            rpU.RemoveFile(mstrFRmvList(loopDown))
            ' Removals continue the bar after the downloads, offset by the download count.
            lngCurPgBarPosn = Math.Round(sngPosPerItem * (loopDown + mstrFileList.Length), 0)
            'have moved up the update from the end of this loop -- collect each of the numbers first, then the sngPosPerItem
            If lngCurPgBarPrctg < lngCurPgBarPosn Then
                lngCurPgBarPrctg = lngCurPgBarPosn
                prgStatus.Value = lngCurPgBarPosn
                Application.DoEvents()
            End If
        Next
        prgStatus.Visible = False
        mblnDownloadedAll = True
        DoDownloadAndRemove = (UBound(mstrFileList) + 1 > intNumberOfErrors)
end_download:
    End Function

    'PROPERTIES
    Public Property FileList As String()
        Get
            Return mstrFileList
        End Get
        Set
            mstrFileList = Value
        End Set
    End Property
    Public Property FileRemoveList As String()
        Get
            Return mstrFRmvList
        End Get
        Set
            mstrFRmvList = Value
        End Set
    End Property
    Public Property FolderRemoveList As String()
        Get
            Return mstrFdRmvLst
        End Get
        Set
            mstrFdRmvLst = Value
        End Set
    End Property
    Public ReadOnly Property AnyItemInList As Boolean
        Get
            Return UBound(mstrFileList) >= 0 Or UBound(mstrFRmvList) >= 0 Or UBound(mstrFdRmvLst) >= 0
        End Get
    End Property
    Public Property SkipErrors As Boolean
        Get
            Return mblnSkipErrors
        End Get
        Set
            mblnSkipErrors = Value
        End Set
    End Property
    Public ReadOnly Property DownloadedAll As Boolean
        Get
            ' This is also True when all lists are empty, because UBound of an empty array is -1.
            Return mblnDownloadedAll Or Not AnyItemInList
        End Get
    End Property
    Public ReadOnly Property TheLastError As String
        Get
            Return mstrTheLastError
        End Get
    End Property
    Private mstrFileList() As String
    Private mstrFRmvList() As String
    Private mstrFdRmvLst() As String

    Private Sub TerminateDownload()
        Me.Close()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        TerminateDownload()
    End Sub
End Class
