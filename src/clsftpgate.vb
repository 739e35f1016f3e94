' Two helpers: a folder picker built on the main form's shared folder browser dialog, and an FTP
' gateway built on one FTPConnection. The gateway connects through Open, asking for a login when
' credentials are missing. IsOpenedFor makes sure the connection points at the host of a given FTP
' path, reopening or reconnecting as needed. SetActualFolder then moves the server working
' directory step by step, keeping an XML map of known folders whose current element follows the
' server directory. UpLoadFile chains these, and failures are recorded in a CError read through
' RpError. Option Compare Text makes every "=" string test here case-insensitive, including host
' and folder name matches.
Option Compare Text
Option Explicit On

Imports EnterpriseDT.Net.Ftp

''' <summary>
''' Each ShowSpec call uses the form's single dialog, so the start path and Description set here
''' carry over to any other user of that dialog.
''' </summary>
Friend Class CdatFolderSelect
    ''' <summary>
    ''' The text box is bound for one call only, because ShowSpec clears it before it returns
    ''' normally, so it must be set again before each call.
    ''' </summary>
    Dim mtxtBindedTextBox As TextBox = Nothing
    Dim mstrSelectedFolder As String = ""
    Dim mblnCanceled As Boolean = False

    ''' <summary>
    ''' Returns True only when the user confirms a non-empty folder; Canceled tells a dismissed
    ''' dialog apart from an empty pick.
    ''' </summary>
    Public Function ShowSpec(Optional ByVal blnSkipTextBox As Boolean = False) As Boolean
        mblnCanceled = False
        ShowSpec = False

        ' Start path order: the bound text box unless skipped, otherwise the last folder picked,
        ' otherwise whatever the dialog already holds.
        If blnSkipTextBox = False And Not IsNothing(mtxtBindedTextBox) Then frmMain.cmnDialog1FolderBrowser.SelectedPath = mtxtBindedTextBox.Text _
        Else If Not mstrSelectedFolder = "" Then frmMain.cmnDialog1FolderBrowser.SelectedPath = mstrSelectedFolder

        If frmMain.cmnDialog1FolderBrowser.ShowDialog() = DialogResult.OK Then
            mstrSelectedFolder = frmMain.cmnDialog1FolderBrowser.SelectedPath
            ' This exit skips the unbinding below, so the text box stays bound for the next call.
            If mstrSelectedFolder = "" Then Exit Function
            If blnSkipTextBox = False And Not IsNothing(mtxtBindedTextBox) Then mtxtBindedTextBox.Text = mstrSelectedFolder
            ShowSpec = True
        Else
            mblnCanceled = True
        End If
        ' Reached on OK with a folder and on cancel, so the binding ends after each such call.
        mtxtBindedTextBox = Nothing
    End Function

    Public Property Canceled() As Boolean
        Get
            Canceled = mblnCanceled
        End Get
        Set(ByVal Value As Boolean)
            mblnCanceled = Value
        End Set
    End Property

    Public Property BindedTextBox() As TextBox
        Get
            BindedTextBox = mtxtBindedTextBox
        End Get
        Set(ByVal Value As TextBox)
            mtxtBindedTextBox = Value
        End Set
    End Property

    Public Property SelectedFolder() As String
        Get
            SelectedFolder = mstrSelectedFolder
        End Get
        Set(ByVal Value As String)
            mstrSelectedFolder = Value
        End Set
    End Property

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Reads and writes the Description of the shared dialog, not a field of this object.
    ''' </summary>
    Public Property Text() As String
        Get
            Text = frmMain.cmnDialog1FolderBrowser.Description
        End Get
        Set(ByVal Value As String)
            frmMain.cmnDialog1FolderBrowser.Description = Value
        End Set
    End Property
End Class

Friend Class CdatFtpGate
    Dim mobjError As New CError
    Dim mobjFTP As FTPConnection = Nothing
    ''' <summary>
    ''' Cache of folders already visited on the server: a root ftp-folders-map with nested folder
    ''' elements, each named by its name attribute.
    ''' </summary>
    Dim mobjFoldersDom As New MSXML2.DOMDocument60
    ''' <summary>
    ''' Map element for the current server working directory; SetActualFolder moves it together with
    ''' each directory change.
    ''' </summary>
    Dim mobjActFldMapElm As MSXML2.IXMLDOMElement = Nothing
    Dim mstrHost, mstrUser, mstrPswd As String
    ''' <summary>
    ''' Set only by a successful Open and cleared by InitGate; IsOpenedFor relies on it to decide
    ''' whether to open at all.
    ''' </summary>
    Dim mblnOpened As Boolean

    Sub New()
        InitGate()
    End Sub

    ''' <summary>
    ''' Connects to the host part of strFtpRef and returns False if the path has no host, the login
    ''' is cancelled or the connection gives up.
    ''' </summary>
    Public Function Open(ByVal strFtpRef As String, Optional ByVal strUser As String = "", Optional ByVal strPswd As String = "") As Boolean
        Dim frmLogin As dlgLogin

        Open = False
        strFtpRef = rpU.GetHostFromFtpPath(strFtpRef)
        If strFtpRef = "" Then Exit Function
        ' The login dialog runs when either the user (after trimming) or the password is empty;
        ' only this branch updates the stored host, user and password.
        If Trim(strUser) = "" Or strPswd = "" Then
            frmLogin = New dlgLogin
            frmLogin.LogName = strUser
            frmLogin.SrvAdddress = strFtpRef
            frmLogin.FtpInfoMark = True
            frmLogin.ShowDialog()
            ' Cancelling leaves the stored host and credentials as they were.
            If Not (frmLogin.DialogResult = DialogResult.OK) Then Exit Function
            mstrHost = strFtpRef
            mstrPswd = frmLogin.LogPassword
            mstrUser = frmLogin.LogName
        End If
        Try
            ' The same connection object is reused until InitGate drops it.
            If mobjFTP Is Nothing Then mobjFTP = New FTPConnection
            mobjFTP.ServerAddress = mstrHost
            mobjFTP.UserName = mstrUser
            mobjFTP.Password = mstrPswd
            mobjFTP.Connect()
        Catch
            ' A failed connect resets all state, folder map included, then calls Open again with
            ' an empty password. That forces the login dialog, so the user retries until the
            ' connect succeeds or they cancel.
            InitGate()
            Open = Open(strFtpRef, strUser, "")
            Exit Function
        End Try
        mblnOpened = True
        Open = True

    End Function

    ''' <summary>
    ''' Returns True once the connection serves the host of strFtpFolder and, if asked, the working
    ''' directory is that folder. Without blnOpenIfNot it never opens or switches hosts, so it just
    ''' reports False.
    ''' </summary>
    Public Function IsOpenedFor(ByRef strFtpFolder As String, _
                                Optional ByVal blnOpenIfNot As Boolean = False, _
                                Optional ByVal blnSetActualDir As Boolean = False, _
                                Optional ByVal strAsUser As String = "") As Boolean
        Dim blnHostChanged As Boolean = False

        IsOpenedFor = False
        If strFtpFolder = "" Then Exit Function

        If Not mblnOpened Then
            If Not blnOpenIfNot Then Exit Function
            If Not Open(strFtpFolder, strAsUser, "") Then Exit Function
            blnHostChanged = True
        End If
        ' Empty Then branch: same host, nothing to do. A different host needs Close followed by
        ' Open, and that Open may show the login dialog again.
        If rpU.GetHostFromFtpPath(strFtpFolder) = HostDomain Then
        Else
            If Not blnOpenIfNot Then Exit Function
            If Not Close() Then Exit Function
            If Not Open(strFtpFolder, strAsUser, "") Then Exit Function
            blnHostChanged = True
        End If
        ' A connection opened just now is not checked again; an older one that has dropped is
        ' restored through Reconnect with the stored credentials.
        If blnHostChanged Then
        ElseIf mobjFTP.IsConnected = False Then
            If Not Reconnect() Then Exit Function
        End If
        If blnSetActualDir Then
            IsOpenedFor = SetActualFolder(strFtpFolder)
        Else
            IsOpenedFor = True
        End If
    End Function

    ''' <summary>
    ''' Moves the server working directory to the folder in strFtpFolder. With blnSkipCreating it
    ''' only navigates; otherwise it creates missing directories on the way. strLastStep gets the
    ''' last path step walked.
    ''' </summary>
    Public Function SetActualFolder(ByRef strFtpFolder As String, _
                                    Optional ByVal blnSkipCreating As Boolean = False, _
                                    Optional ByRef strLastStep As String = "") As Boolean
        Dim strPath As String = rpU.GetDirRefFromFtpPath(strFtpFolder, False)
        Dim objFoundElm As MSXML2.IXMLDOMElement
        Dim astrSteps() As String
        Dim adatWorkingFoldersList() As String
        Dim lngStep, lngAt2 As Long
        Dim varNewDirRes As Object = False
        Dim blnAlreadyChanged As Boolean
        Dim strStep As String
        Dim blnFoundInXml As Boolean

        SetActualFolder = False
        Try
            ' Already there means True at once; any exception here, such as having no connection
            ' object, returns False.
            SetActualFolder = (mobjFTP.ServerDirectory = strPath)
        Catch objError As Exception
            Exit Function
        End Try
        If SetActualFolder Then Exit Function
        ' From the root the steps are the path after its first slash; from elsewhere they are the
        ' relative route from the current server directory to the target.
        If mobjFTP.ServerDirectory = "/" Or mobjFTP.ServerDirectory = "" Then
            strStep = rpU.SubstrAfter(strPath.Replace("://", ":"), "/")
        Else
            Try
                strStep = rpU.GetRelRefBetweenGnrl(mobjFTP.ServerDirectory, strPath)

            Catch err As Exception
                SetActualFolder = False
                Exit Function
            End Try
        End If
        Try
            ' Fast path: if the map already knows the folder, one absolute directory change is
            ' enough. If that change fails, the step-by-step walk below runs instead.
            objFoundElm = mobjFoldersDom.selectSingleNode(FdsConvertRefToXPath(strPath))
        Catch
            objFoundElm = Nothing
        End Try
        If Not objFoundElm Is Nothing Then
            Try
                mobjFTP.ChangeWorkingDirectory(strPath)
            Catch
                objFoundElm = Nothing
            End Try
        End If
        If Not objFoundElm Is Nothing Then
            mobjActFldMapElm = objFoundElm
            SetActualFolder = True
        Else
            If mobjActFldMapElm Is Nothing Then mobjActFldMapElm = mobjFoldersDom.documentElement
            If Not strStep = "" Then
                Try
                    ' Each step is handled in turn. "." is skipped. ".." goes up on the server and
                    ' in the map, falling back to the map root when the parent is not an element.
                    ' Any other name is resolved against the current map element.
                    astrSteps = strStep.Split(New Char() {"/"c})
                    For lngStep = 0 To UBound(astrSteps)
                        blnAlreadyChanged = False
                        If astrSteps(lngStep) = "." Then
                        ElseIf astrSteps(lngStep) = ".." Then
                            If Not mobjFTP.ChangeWorkingDirectoryUp Then Err.Raise(0, , rpLang("CdatFtpGate", 1, 2, 1, False, "", False))
                            If Not mobjActFldMapElm Is Nothing Then
                                If mobjActFldMapElm.parentNode.nodeType = MSXML2.DOMNodeType.NODE_ELEMENT Then
                                    mobjActFldMapElm = mobjActFldMapElm.parentNode
                                Else
                                    mobjActFldMapElm = mobjFoldersDom.documentElement
                                End If
                            End If
                        Else
                            ' In navigate-only mode, a name that is neither in the map nor a
                            ' directory is looked up among the plain file names. If it is not
                            ' there the result is False. If it is the last step it is left alone
                            ' as a file, and its name still reaches strLastStep.
                            If blnSkipCreating Then
                                objFoundElm = mobjActFldMapElm.selectSingleNode("*[@name='" & astrSteps(lngStep) & "']")
                                blnFoundInXml = Not objFoundElm Is Nothing
                                If Not blnFoundInXml Then
                                    If Not mobjFTP.DirectoryExists(astrSteps(lngStep)) Then
                                        adatWorkingFoldersList = mobjFTP.GetFiles
                                        blnFoundInXml = False
                                        For lngAt2 = 0 To UBound(adatWorkingFoldersList)
                                            If adatWorkingFoldersList(lngAt2) = astrSteps(lngStep) Then
                                                blnFoundInXml = True
                                                Exit For
                                            End If
                                        Next
                                        If Not blnFoundInXml Then Exit Function
                                        ' A match that is not the last step is treated as a
                                        ' folder: it is added to the map and entered.
                                        If UBound(astrSteps) > lngStep Then
                                            objFoundElm = rpU.InsertElm(mobjActFldMapElm, "folder", False, Nothing, "", False)
                                            objFoundElm.setAttribute("name", astrSteps(lngStep))
                                            blnAlreadyChanged = True
                                        End If
                                    Else
                                        objFoundElm = rpU.InsertElm(mobjActFldMapElm, "folder", False, Nothing, "", False)
                                        objFoundElm.setAttribute("name", astrSteps(lngStep))
                                        blnAlreadyChanged = True
                                    End If
                                Else
                                    blnAlreadyChanged = True
                                End If
                            Else
                                ' In creating mode, a name missing from the map is created on the
                                ' server when it is not a directory there, and then recorded in
                                ' the map.
                                objFoundElm = mobjActFldMapElm.selectSingleNode("*[@name='" & astrSteps(lngStep) & "']")
                                blnFoundInXml = Not objFoundElm Is Nothing
                                If Not blnFoundInXml Then
                                    If Not mobjFTP.DirectoryExists(astrSteps(lngStep)) Then
                                        Try
                                            mobjFTP.CreateDirectory(astrSteps(lngStep))
                                            blnAlreadyChanged = True
                                        Catch objError As Exception
                                            ' When creating fails, a successful change into the
                                            ' name means the server is already inside it.
                                            ' blnAlreadyChanged stays False, so only the map
                                            ' element moves, on the line after the insert.
                                            If Not mobjFTP.ChangeWorkingDirectory(astrSteps(lngStep)) Then
                                                Err.Raise(0, , rpLang("CdatFtpGate", 1, 4, 1, False, "", False) & astrSteps(lngStep))
                                            End If
                                        End Try
                                    Else
                                        blnAlreadyChanged = True
                                    End If
                                    objFoundElm = rpU.InsertElm(mobjActFldMapElm, "folder", False, Nothing, "", False)
                                    objFoundElm.setAttribute("name", astrSteps(lngStep))
                                    If Not blnAlreadyChanged Then mobjActFldMapElm = objFoundElm
                                Else
                                    blnAlreadyChanged = True
                                End If
                            End If
                        End If
                        ' blnAlreadyChanged being True means the server still has to enter this
                        ' step; the map element follows it only after that change succeeds.
                        If blnAlreadyChanged Then
                            If Not mobjFTP.ChangeWorkingDirectory(astrSteps(lngStep)) Then
                                Err.Raise(0, , rpLang("CdatFtpGate", 1, 3, 1, False, "", False) & astrSteps(lngStep))
                            End If
                            mobjActFldMapElm = objFoundElm
                        End If
                        ' Set once, on the final step; an earlier early exit leaves strLastStep
                        ' unchanged.
                        If UBound(astrSteps) = lngStep Then strLastStep = astrSteps(lngStep)
                    Next
                Catch objErr As Exception
                    ' Any failure during the walk, including the raised errors above, falls back
                    ' to one absolute change to the target path. Only when that also fails is
                    ' error 735 recorded and False returned.
                    Try
                        varNewDirRes = mobjFTP.ChangeWorkingDirectory(strPath)
                    Catch
                        varNewDirRes = False
                    End Try
                    If Not varNewDirRes Then
                        mobjError.ClassName = "CdatFtpGate"
                        mobjError.Description = rpLang("CdatFtpGate", 1, 1, 1, False, "", False) & vbCrLf & objErr.Message
                        mobjError.Number = 735
                        mobjError.ProcedureName = "SetActualFolder"
                        mobjError.Reference = strFtpFolder
                        Exit Function
                    End If
                End Try
            End If
            SetActualFolder = True
        End If
    End Function

    ''' <summary>
    ''' Navigates without creating, then returns the last segment of strPath. For "a/b/" or "a\b"
    ''' the result is "b". For a path with no separator at all, such as "b", the result is the last
    ''' step recorded by SetActualFolder.
    ''' </summary>
    Public Function DirFtp(ByRef strPath As String) As String
        Dim astrSteps() As String
        Dim lngFolders As Long

        DirFtp = ""
        If Not SetActualFolder(strPath, True, DirFtp) Then Exit Function

        astrSteps = Split(Replace(strPath, "\", "/"), "/")
        lngFolders = UBound(astrSteps)
        If lngFolders > 0 And astrSteps(UBound(astrSteps)) = "" Then
            DirFtp = astrSteps(UBound(astrSteps) - 1)
        ElseIf lngFolders > 0 Then
            DirFtp = astrSteps(UBound(astrSteps))
        End If

    End Function

    ''' <summary>
    ''' Needs all three stored values; passing both credentials makes Open skip the login dialog.
    ''' </summary>
    Public Function Reconnect() As Boolean
        Reconnect = False
        If mstrHost = "" Or mstrPswd = "" Or mstrUser = "" Then Exit Function
        Reconnect = Open(mstrHost, mstrUser, mstrPswd)
    End Function

    ''' <summary>
    ''' Opens or switches the connection as needed and enters, creating if missing, strFtpFolder. It
    ''' then uploads strSrcFolder\strFileName under the same name into that server directory.
    ''' Failure records error 734.
    ''' </summary>
    Public Function UpLoadFile(ByRef strSrcFolder As String, ByRef strFtpFolder As String, ByRef strFileName As String, Optional ByVal blnCloseConnOnLoad As Boolean = False) As Boolean

        UpLoadFile = False
        If IsOpenedFor(strFtpFolder, True, True) = False Then Exit Function
        Try
            mobjFTP.UploadFile(strSrcFolder & "\" & strFileName, strFileName)
        Catch err As Exception
            mobjError.ClassName = "CdatFtpGate"
            mobjError.Description = rpLang("CdatFtpGate", 1, 5, 1, False, "", False) & strSrcFolder & "\" & strFileName & vbCrLf & rpLang("CdatFtpGate", 1, 5, 2, False, "", False) & mobjFTP.ServerAddress & "/" & mobjFTP.ServerDirectory & "/" & strFileName & ";  " & err.Message
            mobjError.Number = 734
            mobjError.ProcedureName = "SetActualFolder"
            mobjError.Reference = strFtpFolder
            Exit Function
        End Try
        ' The connection is closed only after a successful upload, and only on request.
        If blnCloseConnOnLoad Then Close()
        UpLoadFile = True

    End Function

    ''' <summary>
    ''' The state is reset only when closing succeeds. With no connection object, Close throws, so
    ''' the result is False and the state is kept.
    ''' </summary>
    Public Function Close() As Boolean
        Try
            mobjFTP.Close()
            Close = True
            InitGate()
        Catch
            Close = False
        End Try

    End Function

    ''' <summary>
    ''' Drops the connection object without closing it and empties the folder map, so the cache
    ''' never outlives its host.
    ''' </summary>
    Public Sub InitGate()
        mobjFTP = Nothing
        mstrHost = ""
        mstrUser = ""
        mstrPswd = ""
        mblnOpened = False
        FdsMpSetAsNew()
    End Sub

    Public ReadOnly Property HostDomain() As String
        Get
            HostDomain = mstrHost
        End Get
    End Property

    ''' <summary>
    ''' Reads the live server directory, so it throws when no connection object exists.
    ''' </summary>
    Public ReadOnly Property ActDirectoryRef() As String
        Get
            ActDirectoryRef = mobjFTP.ServerDirectory
        End Get
    End Property

    Public ReadOnly Property UserName() As String
        Get
            UserName = mstrUser
        End Get
    End Property

    Private Sub FdsMpSetAsNew()
        ' Synchronous loading makes the empty map usable as soon as loadXML returns.
        mobjFoldersDom.async = False
        mobjFoldersDom.loadXML("<?xml version='1.0' encoding='utf-8'?><ftp-folders-map/>")
    End Sub

    Private Function FdsConvertRefToXPath(ByRef strFolderRef As String) As String
        Dim strStepsList() As String

        FdsConvertRefToXPath = ""
        If strFolderRef = "" Then Exit Function
        If strFolderRef.Substring(0, 1) = "/" Then
            FdsConvertRefToXPath = "/*"
            If Len(strFolderRef) = 1 Then Exit Function
            strStepsList = Trim(strFolderRef.Substring(1)).Split(New Char() {"/"c})
            FdsConvertRefToXPath = "/*/"
        Else
            strStepsList = Trim(strFolderRef).Split(New Char() {"/"c})
            FdsConvertRefToXPath = ""
        End If
        If strStepsList(UBound(strStepsList)) = "" Then ReDim Preserve strStepsList(UBound(strStepsList) - 1)
        FdsConvertRefToXPath = FdsConvertRefToXPath & "folder[@name='" & Join(strStepsList, "']/folder[@name='") & "']"
    End Function

    ''' <summary>
    ''' Holds the details of the last recorded failure; nothing here clears them after a later
    ''' success.
    ''' </summary>
    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property
End Class
