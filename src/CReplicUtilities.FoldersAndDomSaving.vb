' Helper routines for paths that may be local, FTP or HTTP, and for building, copying and saving
' MSXML documents. Methods that take a path branch on its form: 'ftp:' paths go through a gate
' from GetFtpGate, HTTP paths go through a CDatClient chosen by GetHttpClient, and other paths use
' local file calls. GetHttpClient caches one client in mobjHttpClient, which SaveDOM and
' RefreshVersions reuse; it logs in only when that client has no server address yet. Failures are
' reported by return value, as False, Nothing or a non-empty message string, and some details are
' kept in mstrError. Option Compare Text makes the = and <> string comparisons in this file
' case-insensitive, including server addresses and namespace URIs.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Imports RpTransfer.rpUtilities
Imports RpTransfer.rpEntMgmt
Imports RpTransfer.rpNetFTP
Imports RpTransfer.rpDatHttp

Partial Friend Class CReplicUtilities

    ''' <summary>
    ''' Returns a logged-in client for the server named in an HTTP path, or Nothing. strPath is only
    ''' read here, even though it is passed ByRef.
    ''' </summary>
    Public Function GetHttpClient( _
        ByRef strPath As String, _
        ByVal blnCombinAuth As Boolean _
        ) As CDatClient

        Dim blnNeedLogin As Boolean
        Dim objClient As CDatClient

        blnNeedLogin = False
        objClient = Nothing
        ' Non-HTTP paths return Nothing and leave the cached client alone.
        If Not IsItHttpPath(strPath) Then GoTo L0

        ' A QuavarelClient for the same server takes precedence over the cached client.
        If QuavarelClient IsNot Nothing AndAlso QuavarelClient.FxnServerAddress = GetSrvAddrFromHttpPath(strPath) Then
            objClient = QuavarelClient
        End If
        ' If the cached client already holds a different, non-empty server address, neither branch
        ' sets blnNeedLogin, so Nothing is returned and the cached client is not re-targeted.
        If objClient Is Nothing Then
            If mobjHttpClient IsNot Nothing Then
                If mobjHttpClient.FxnServerAddress = GetSrvAddrFromHttpPath(strPath) Then
                    objClient = mobjHttpClient
                ElseIf mobjHttpClient.FxnServerAddress = "" And GetSrvAddrFromHttpPath(strPath) <> "" Then
                    'it is a first instantiation and it is so far empty
                    blnNeedLogin = True
                End If
            Else
                'not instantiated yet
                blnNeedLogin = True
            End If
        End If
        ' A login is attempted only when there is no cached client, or when the cached client has
        ' an empty address and the path yields a non-empty one.
        If blnNeedLogin Then
            'making a new client
            If mobjHttpClient Is Nothing Then mobjHttpClient = New CDatClient
            objClient = mobjHttpClient
            ' The address and auth mode must be set before LoginToServer, which uses them.
            objClient.FxnServerAddress = GetSrvAddrFromHttpPath(strPath)
            objClient.FxnCombinatedAuth = blnCombinAuth
            With objClient
                If Not .LoginToServer(True) Then
                    ' Swapping in a fresh client with an empty address means the next call sees
                    ' "first instantiation" again and retries the login, instead of reusing the
                    ' failed client.
                    mobjHttpClient = New CDatClient 'making a destroyed object
                    objClient = Nothing
                End If
            End With 'objClient
        End If

L0:
        Return objClient
    End Function

    ''' <summary>
    ''' Makes sure the FTP gate for a path is open on that folder, reconnecting once if needed.
    ''' Returns True only if the final IsOpenedFor check succeeds.
    ''' </summary>
    Public Function PrepareFtpFolder( _
        ByVal strPath As String, _
        Optional ByRef blnWithFileNameToExcept As Boolean = False) As Boolean

        ' The gate is looked up with the path as passed, before backslashes are converted.
        Dim objGate As CdatFtpGate = GetFtpGate(strPath)

        PrepareFtpFolder = False
        strPath = strPath.Replace("\", "/")
        If blnWithFileNameToExcept Then
            strPath = SubstrBeforeLast(strPath, "/")
        End If
        If objGate Is Nothing Then GoTo L0

        With objGate
            'if it is opened and not in error
            PrepareFtpFolder = .IsOpenedFor(strPath, True, True, RpTransfer.rpSettings.AppSettings.BasicServerFoldersFtpUserName)
            If Not PrepareFtpFolder Then
                'try to reconnect (it should be set up to do it itself)
                PrepareFtpFolder = .Reconnect
                ' A failed reconnect only records the error. The second IsOpenedFor check below
                ' still runs and decides the result.
                If Not PrepareFtpFolder Then mstrError = .RpError.Description
                'retry
                PrepareFtpFolder = .IsOpenedFor(strPath, True, True, RpTransfer.rpSettings.AppSettings.BasicServerFoldersFtpUserName)
                If Not PrepareFtpFolder Then mstrError = .RpError.Description
            End If
        End With 'objGate
L0:
        Return PrepareFtpFolder
    End Function

    ''' <summary>
    ''' Checks a name against ASCII-only rules. The first character must be a letter or underscore,
    ''' and later characters may also be digits, plus '-' when blnDashIsValid is set. An empty name
    ''' returns False. Example: "_x1" passes by default, and "a-b" passes only with the dash flag.
    ''' </summary>
    Public Function IsItValidQName( _
        ByRef strName As String, _
        Optional ByRef blnUnderscoresNotValid As Boolean = False, _
        Optional ByRef blnUpperCaseNotValid As Boolean = False, _
        Optional ByRef blnDashIsValid As Boolean = False _
         ) As Boolean

        Dim intAsc As Short
        Dim i As Short

        ' The function result is never set to False explicitly; every GoTo L0 leaves the default
        ' False.
        If strName = "" Then GoTo L0
        intAsc = Asc(Left(strName, 1))
        ' Empty branches mean "accepted". 97–122 are a–z, 95 is '_' and 65–90 are A–Z, so a
        ' leading digit or dash falls to the Else branch.
        If intAsc >= 97 And intAsc <= 122 Then
        ElseIf intAsc = 95 And Not blnUnderscoresNotValid Then
        ElseIf intAsc >= 65 And intAsc <= 90 And Not blnUpperCaseNotValid Then
        Else
            GoTo L0
        End If
        For i = 2 To Len(strName)
            ' Any character outside the listed ASCII codes, including accented letters, reaches
            ' Else and rejects the whole name.
            intAsc = Asc(Mid(strName, i, 1))
            If intAsc >= 97 And intAsc <= 122 Then
            ElseIf intAsc >= 48 And intAsc <= 57 Then
            ElseIf intAsc >= 65 And intAsc <= 90 And Not blnUpperCaseNotValid Then
            ElseIf intAsc = 95 And Not blnUnderscoresNotValid Then
            ElseIf intAsc = 45 And blnDashIsValid Then
            Else
                GoTo L0
            End If
        Next i
        IsItValidQName = True
L0:
    End Function

    ''' <summary>
    ''' Returns the Windows folder path. Special folder 0 of the late-bound
    ''' Scripting.FileSystemObject is the Windows directory, and late binding works here because of
    ''' Option Strict Off.
    ''' </summary>
    Public Function GetWindowsWayStr() As String
        Dim objWinObj As Object = CreateObject("Scripting.FileSystemObject")

        GetWindowsWayStr = objWinObj.GetSpecialFolder(0).Path
        objWinObj = Nothing
    End Function

    ''' <summary>
    ''' Copies the named XSLT template from one stylesheet into another, then recursively copies
    ''' every template it reaches through call-template. Returns False if a DOM is empty, the name
    ''' is empty, or any needed template is missing from the source.
    ''' </summary>
    Public Function CopyXslTemp(ByRef objFromDom As DOMDocument60, ByRef objToDom As DOMDocument60, ByRef strName As String) As Boolean
        Dim objSubElems As IXMLDOMNodeList
        Dim objChildElem As IXMLDOMElement
        Dim objTemplElm As IXMLDOMElement

        If objFromDom Is Nothing Then GoTo L0
        If objToDom Is Nothing Then GoTo L0
        If objFromDom.documentElement Is Nothing Then GoTo L0
        If objToDom.documentElement Is Nothing Then GoTo L0
        If strName = "" Then GoTo L0
        'test if name template already exists
        objTemplElm = objToDom.selectSingleNode("/*/*[local-name()='template' and @name='" & strName & "']")
        If objTemplElm IsNot Nothing Then
            'already copied
            CopyXslTemp = True
        Else
            'copy the root template
            objTemplElm = objFromDom.selectSingleNode("/*/*[local-name()='template' and @name='" & strName & "']")
            If objTemplElm Is Nothing Then GoTo L0

            ' The clone is appended before recursing, so that the check above sees it during the
            ' recursive calls.
            objToDom.documentElement.appendChild(objTemplElm.cloneNode(True))
            'go over sub call-templates and copy them
            objSubElems = objTemplElm.selectNodes(".//*[local-name()='call-template']")
            For Each objChildElem In objSubElems
                If Not CopyXslTemp(objFromDom, objToDom, RpTransfer.rpU.GetAttribute(objChildElem, "name")) Then GoTo L0
            Next objChildElem

            CopyXslTemp = True
        End If
L0:
    End Function

    '2) methods additional to those of the VB6 FileSystemObject

    Public Function GetSubfolderList(ByRef strFolder As String) As String()
        'rebuilding VB6 Filesystemobject GetFolders function to Array of String
        Dim strSubfolderList() As String
        Dim dirinfo As String
        Dim strFolderName As String

        ReDim strSubfolderList(-1)
        ' The first element of the result is the folder path itself, and the subfolder names,
        ' without paths, follow. A blank folder returns just that one element.
        AddStringToArray(strSubfolderList, strFolder, False, False, False)
        If Trim(strFolder) = "" Then
            GetSubfolderList = strSubfolderList
            GoTo L0
        End If
        '## Below a directories are iterated, but other types of FileSystemInfo objects can be iterated as well
        Try
            For Each dirinfo In My.Computer.FileSystem.GetDirectories(strFolder)
                strFolderName = System.IO.Path.GetFileName(dirinfo)
                'redim the array and assign the folder name
                AddStringToArray(strSubfolderList, strFolderName, False, True, False)
            Next dirinfo
        Catch ex As Exception
            ' Any error, such as a missing or inaccessible folder, returns Nothing rather than a
            ' partial list.
            GetSubfolderList = Nothing
            GoTo L0
        End Try
        GetSubfolderList = strSubfolderList
L0:
    End Function

    ''' <summary>
    ''' Lists the file names in the top level of a folder that match strMask. As in
    ''' GetSubfolderList, element 0 is the folder path and any error returns Nothing.
    ''' </summary>
    Public Function GetFileList(ByRef strFolder As String, _
      Optional ByRef strMask As String = "*.*") As String()
        Dim strFileList() As String
        Dim files() As String
        Dim strFolderName As String
        Dim filename As String

        ReDim strFileList(-1)
        ' An empty mask is written back to the ByRef argument as "*.*".
        If strMask = "" Then strMask = "*.*"
        files = New String() {strMask}
        AddStringToArray(strFileList, strFolder, False, False, False)
        Try
            For Each strFolderName In My.Computer.FileSystem.GetFiles(strFolder, Microsoft.VisualBasic.FileIO.SearchOption.SearchTopLevelOnly, files)
                filename = System.IO.Path.GetFileName(strFolderName)
                'for OS buried SYSTEM (hidden) files skip
                Select Case LCase(filename)
                    Case "thumbs.db"
                    Case "desktop.ini"
                    Case Else
                        'redim the array and assign the folder name
                        AddStringToArray(strFileList, filename, False, True, False)
                End Select
            Next strFolderName

        Catch ex As Exception
            GetFileList = Nothing
            GoTo L0
        End Try
        GetFileList = strFileList

L0:
    End Function

    ''' <summary>
    ''' Tests one character, given either as a string or as its code; a non-zero intASCII takes
    ''' priority over strCharacter. Unlike IsItValidQName, it does not distinguish first and later
    ''' positions.
    ''' </summary>
    Public Function IsItQNameChar(Optional ByVal strCharacter As String = "", Optional ByVal intASCII As Short = 0, Optional ByRef blnDashIsValid As Boolean = False, Optional ByRef blnEmptyCharNotValid As Boolean = False, Optional ByRef blnDigitsNonValid As Boolean = False) As Boolean

        If Len(strCharacter) < 1 And intASCII = 0 Then
            ' No character at all counts as valid unless blnEmptyCharNotValid is set.
            IsItQNameChar = Not blnEmptyCharNotValid
            GoTo L0
        End If

        If intASCII = 0 Then
            intASCII = Asc(Left(strCharacter, 1))
        End If

        ' Digits are decided here, by the flag alone. Other codes are True only for A–Z, '_', a–z,
        ' or '-' when the dash flag is set, and otherwise stay False.
        If intASCII >= 48 And intASCII <= 57 Then
            IsItQNameChar = Not blnDigitsNonValid
            GoTo L0
        End If
        If intASCII >= 65 And intASCII <= 90 Then
            IsItQNameChar = True
        ElseIf intASCII = 95 Then
            IsItQNameChar = True
        ElseIf intASCII >= 97 And intASCII <= 122 Then
            IsItQNameChar = True
        ElseIf intASCII = 45 And blnDashIsValid Then
            IsItQNameChar = True
        End If
L0:
    End Function

    ''' <summary>
    ''' Maps the first character of a type code to a type name. With Option Compare Text, upper-case
    ''' letters match too, so "N" or "C" gives "number", and an empty string gives "string".
    ''' </summary>
    Public Function GetTypeByAChar(ByRef strChar As String) As String
        If Left(strChar, 1) = "n" Or Left(strChar, 1) = "c" Then

            Return "number"

        ElseIf Left(strChar, 1) = "d" Then

            Return "date"

        ElseIf Left(strChar, 1) = "t" Then

            Return "time"

        ElseIf Left(strChar, 1) = "c" Then

            Return "date-time"

        ElseIf Left(strChar, 1) = "b" Then

            Return "boolean"
        Else
            Return "string"
        End If
    End Function

    ''' <summary>
    ''' Resolves an XPath relative to a parent element. An empty path returns the parent itself, and
    ''' a null parent or no match returns Nothing.
    ''' </summary>
    Public Function GetChildElem(ByRef objParElem As IXMLDOMElement, ByRef strPath As String) As IXMLDOMElement
        Dim objChild As IXMLDOMElement

        objChild = Nothing
        GetChildElem = Nothing
        If objParElem Is Nothing Then GoTo L0
        If strPath = "" Then
            objChild = objParElem
            GoTo L0
        End If
        objChild = objParElem.selectSingleNode(strPath)

L0:
        Return objChild
    End Function

    ''' <summary>
    ''' Holds the last local path for which MyDir found nothing.
    ''' </summary>
    Public ReadOnly Property TestedDir() As String
        Get
            Return mstrTestedDir
        End Get
    End Property

    ''' <summary>
    ''' Dir-like lookup across the three path kinds. It returns "" when nothing is found or an error
    ''' occurs.
    ''' </summary>
    Public Function MyDir(ByRef strPath As String, _
        Optional ByRef vbFileAtt As FileAttribute = FileAttribute.Normal) As String
        Dim strResult As String
        Dim objGate As CdatFtpGate
        Dim strWay As String

        strResult = ""
        If LCase(Left(strPath, 4)) = "ftp:" Then
            objGate = GetFtpGate(strPath)
            If objGate Is Nothing Then
                GoTo L0
            End If
            strResult = objGate.DirFtp(strPath)
        ElseIf IsItHttpPath(strPath) Then
            'I do not see a reason to substitute the whole function with a sub - neglecting the UI part
            strWay = GetFileNmAndWay(strPath)(1)
            If strWay = "" And vbFileAtt = FileAttribute.Directory Then
                ' When nothing comes back and a directory was asked for, the last path segment is
                ' returned instead. For example, ".../a/b" gives "b".
                strResult = GetLastPart(strPath.Replace("\", "/"), "/", False)
            Else
                strResult = strWay
            End If
            GoTo L0
        Else
            Try
                ' Dir errors, such as a bad path, are swallowed, so they look like "not found".
                strResult = Dir(strPath, vbFileAtt)
            Catch ex As Exception
            End Try
            If strResult = "" Then
                ' Only local misses update TestedDir. FTP and HTTP lookups leave it unchanged.
                mstrTestedDir = strPath
            End If
        End If
L0:
        Return strResult
    End Function


    ''' <summary>
    ''' Creates a folder for the given path kind and returns whether that succeeded.
    ''' </summary>
    Public Function MyMkDir(ByRef strPath As String) As Boolean
        Dim objGate As CdatFtpGate

        MyMkDir = False
        If LCase(Left(strPath, 4)) = "ftp:" Then
            objGate = GetFtpGate(strPath)
            If objGate Is Nothing Then
                GoTo L0
            End If
            MyMkDir = objGate.SetActualFolder(strPath, False, "")
        ElseIf IsItHttpPath(strPath) Then
            '## Especially. Configuration Files can be stored at designated place with another program
            MyMkDir = True
        Else
            Try
                ' MkDir creates a single level and throws if the parent is missing or the folder
                ' already exists. Both cases return False.
                MkDir(strPath)
                MyMkDir = True
            Catch ex As Exception
                MyMkDir = False
            End Try
        End If
L0:
    End Function

    ''' <summary>
    ''' Builds a slash path by walking up from an element while each parent has type="a". Example:
    ''' for c inside b (type="a") inside a (no type), the result is "/b/c".
    ''' </summary>
    Public Function GetWayAttrib(ByRef objStrElm As IXMLDOMElement) As String

        Dim objCurElm As IXMLDOMElement

        GetWayAttrib = ""
        If objStrElm Is Nothing Then
            GoTo L0
        End If
        objCurElm = objStrElm
        GetWayAttrib = "/" & objCurElm.nodeName

        Do While RpTransfer.rpU.GetAttribute(objCurElm.parentNode, "type") = "a"
            objCurElm = objCurElm.parentNode
            GetWayAttrib = "/" & objCurElm.nodeName & GetWayAttrib
        Loop
L0:
    End Function

    ''' <summary>
    ''' Saves a DOM to a local, FTP or HTTP destination. Returns "" on success, or an error message.
    ''' </summary>
    Public Function SaveDOM(ByRef objDom As DOMDocument60, ByRef strDestination As String, Optional ByVal blnCombinAuth As Boolean = False) As String
        'test, if destination is FTP
        Const cstrFce As String = "CReplicUtilities"

        Dim blnUseFTPGate As Boolean
        Dim strDestinFile As String
        Dim strDestinFtpZone, strTempFolder As String
        Dim strSrcFile As String
        Dim objFTPGate As CdatFtpGate
        Dim objCl As CDatClient

        blnUseFTPGate = StartsWith(Trim(LCase(strDestination)), "ftp:")
        strSrcFile = strDestination
        strDestinFile = ""
        strTempFolder = ""
        strDestinFtpZone = ""
        If mblnSpecProt Then
            ProtocolSpec.AddLine("Saving XML DOM to " & strDestination, False, "")
        End If
        ' A Boolean equals Nothing whenever it is False, so a False argument is always replaced by
        ' the configured setting. Passing False cannot turn combined authentication off.
        If blnCombinAuth = Nothing Then blnCombinAuth = RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvCombAuth
        If blnUseFTPGate Then
            'designate the temp path for the port source
            strDestinFtpZone = strDestination.Replace("\", "/")
            strTempFolder = RpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem & "\temps\temporary"
            strDestinFile = SubstrAfterLast(strDestinFtpZone, "/")
            strSrcFile = strTempFolder & "\" & strDestinFile
            strDestinFtpZone = SubstrBeforeLast(strDestinFtpZone, "/")
            ' The temp folder has to exist before objDom.save writes the staging file into it.
            If Not MakeFolderWay(strTempFolder, False, False) Then
                SaveDOM = (RpTransfer.rpLang(cstrFce, 1, 4, 1, False, "", False) & strSrcFile)
                GoTo L0
            End If
        ElseIf IsItHttpPath(strDestination) Then
            objCl = GetHttpClient(strDestination, blnCombinAuth)
            If objCl Is Nothing Then
                Return RpTransfer.rpLang(cstrFce, 1, 7, 1, False, "", False) & strDestination & "'."
            End If
            ' A client that has gone offline since GetHttpClient returned it gets one more login
            ' attempt here.
            If Not objCl.OnLine Then
                If Not objCl.LoginToServer(True) Then
                    SaveDOM = RpTransfer.rpLang(cstrFce, 3, 2, 1, False, "", False) & vbCrLf & vbCrLf & objCl.sError
                    GoTo L0
                End If
            End If
            ' The file name and folder are split at the last "/". The client's "ok" means success
            ' and becomes "", while an empty reply is replaced by the client's error text.
            SaveDOM = objCl.SaveSingleXmlFile(objDom.documentElement, SubstrAfterLast(strDestination, "/"), SubstrBeforeLast(strDestination, "/"), False, True)
            If SaveDOM = "" Then SaveDOM = objCl.sError
            If SaveDOM = "ok" Then SaveDOM = ""
            GoTo L0
        End If
        Try
            ' For local destinations this is the whole save. For FTP it only writes the staging
            ' copy.
            objDom.save(strSrcFile)
            SaveDOM = ""
        Catch ex As Exception
            SaveDOM = (RpTransfer.rpLang(cstrFce, 1, 4, 1, False, "", False) & strSrcFile & "'. " & ex.ToString)
            GoTo L0
        End Try
        If blnUseFTPGate Then
            objFTPGate = GetFtpGate(strDestinFtpZone)
            If objFTPGate Is Nothing Then
                SaveDOM = (RpTransfer.rpLang(cstrFce, 1, 4, 1, False, "", False) & strSrcFile & "'. " & strDestinFtpZone)
                GoTo L0
            End If
            If Not objFTPGate.UpLoadFile(strTempFolder, strDestinFtpZone, strDestinFile, False) Then
                SaveDOM = (RpTransfer.rpLang(cstrFce, 1, 4, 1, False, "", False) & strSrcFile & "'. " & objFTPGate.RpError.Description)
            Else
                Try
                    ' A temp file that cannot be deleted does not turn a successful upload into an
                    ' error.
                    Kill(strTempFolder & "/" & strDestinFile)
                Catch ex As Exception

                End Try
                SaveDOM = ""
            End If
        End If
L0:
    End Function

    ''' <summary>
    ''' Returns True only when GetMasterVers reports a value above zero. A missing client or any
    ''' other result falls through to the default False.
    ''' </summary>
    Public Function RefreshVersions(ByRef strDestination As String, Optional ByVal blnCombinAuth As Boolean = False) As Boolean
        Dim objCl As CDatClient

        objCl = GetHttpClient(strDestination, blnCombinAuth)
        If objCl Is Nothing Then
            Return False
        ElseIf objCl.GetMasterVers(True, True, False) > 0 Then
            Return True
        End If

    End Function

    ''' <summary>
    ''' Saves straight to a local path using On Error handling. On failure it appends the DOM's
    ''' parse-error reason to the message.
    ''' </summary>
    Public Function SaveDOM40(ByRef objDom As DOMDocument60, ByRef strDestination As String) As String
        Const cstrFce As String = "CReplicUtilities"

        SaveDOM40 = ""
        If mblnSpecProt Then
            ProtocolSpec.AddLine("Saving XML DOM(4) to " & strDestination, False, "")
        End If
        On Error GoTo L0
        objDom.save(strDestination)
        On Error GoTo 0
        ' Exit Function keeps a successful save from running into the error label.
        Exit Function
L0:
        SaveDOM40 = RpTransfer.rpLang(cstrFce, 1, 4, 1, False, "", False) & strDestination & "'. " & objDom.parseError.reason
    End Function

    ''' <summary>
    ''' Returns the file's last-write time in UTC, formatted with the current culture's ToString.
    ''' Errors give "" unless blnRaiseExepts asks for the original exception to be rethrown.
    ''' </summary>
    Public Function GetFileDateTimeStr(ByRef strDestin As String, Optional ByRef blnRaiseExepts As Boolean = False) As String
        'get time
        GetFileDateTimeStr = ""
        Try
            GetFileDateTimeStr = My.Computer.FileSystem.GetFileInfo(strDestin).LastWriteTimeUtc.ToString
        Catch ex As Exception
            If blnRaiseExepts Then
                Throw
            End If
        End Try
    End Function

    ''' <summary>
    ''' Builds a positional XPath from the root down to the element. Example: the second c under the
    ''' first b gives "/root/b[1]/c[2]".
    ''' </summary>
    Public Function GetElementPosRef(ByRef objElem As MSXML2.IXMLDOMElement) As String
        Dim objA As MSXML2.IXMLDOMElement

        GetElementPosRef = ""
        If objElem Is Nothing Then GoTo L0
        'utvorit pozicni XPath
        objA = objElem
        ' The loop stops at the root element, whose parent is the document node. That is why the
        ' root is written below without an index.
        While objA.parentNode.nodeType <> DOMNodeType.NODE_DOCUMENT
            ' The index is 1 plus the number of earlier siblings with the same name, which matches
            ' XPath's 1-based positions.
            GetElementPosRef = "/" & objA.nodeName & "[" & objA.selectNodes("preceding-sibling::" & objA.nodeName).length + 1 & "]" & GetElementPosRef
            objA = objA.parentNode
        End While
        GetElementPosRef = "/" & objA.nodeName & GetElementPosRef
L0:
    End Function

    ''' <summary>
    ''' Writes the application and replicator version attributes onto the document element,
    ''' replacing any existing ones.
    ''' </summary>
    Public Sub SetReplicHeadAtts(ByRef objDom As MSXML2.DOMDocument60)
        Dim strVers As String

        If objDom Is Nothing Then
            Exit Sub
        ElseIf objDom.documentElement Is Nothing Then
            Exit Sub
        End If

        strVers = RpTransfer.rpSettings.ConfigVer.WholeVersCode
        If strVers = "" Then strVers = RpTransfer.rpSettings.AppSettings.VersionsLastWholeCode
        Try
            ' Removing a missing attribute is tolerated by the Try block.
            objDom.documentElement.removeAttribute("replicator-version")
            objDom.documentElement.removeAttribute("application-version")
        Catch ex As Exception

        End Try
        ' Creating the attribute node first binds the frp prefix to the NsRpl namespace, and the
        ' setAttribute calls below then fill in its value.
        objDom.documentElement.setAttributeNode(objDom.createNode(DOMNodeType.NODE_ATTRIBUTE, "frp:" & "replicator-version", RpTransfer.rpData.NsRpl))
        objDom.documentElement.setAttribute("frp:application-version", RpTransfer.rpSettings.AppSettings.VersionsLastWholeCode)
        objDom.documentElement.setAttribute("frp:replicator-version", RpTransfer.rpData.Version)
    End Sub

    ''' <summary>
    ''' Finds or adds a prefix:uri entry for a namespace. If the URI is already listed, strNsName is
    ''' set to that entry's prefix. Otherwise a free prefix is chosen by adding a number suffix, and
    ''' the entry is appended to the array.
    ''' </summary>
    Public Sub ConsolidNss(ByRef strNsName As String, ByRef strNsUri As String, ByRef strNssArray() As String)
        Dim blnUriFound As Boolean
        Dim i As Long
        Dim j As Long

        blnUriFound = False
        j = 0
        MsgBox("POZOR: Nepoužito, netestováno!")
        If strNsUri = "" Then GoTo L0
        ' An empty prefix defaults to "tns".
        If strNsName = "" Then strNsName = "tns"
        For i = 0 To UBound(strNssArray)
            If SubstrAfter(strNssArray(i), ":") = strNsUri Then
                strNsName = SubstrBefore(strNssArray(i), ":")
                blnUriFound = True
                Exit For
            ElseIf SubstrBefore(strNssArray(i), ":") = strNsName & IIf(j = 0, "", CStr(j)) Then
                j = j + 1
                i = i + (-1)
            End If
        Next i
        If Not blnUriFound Then
            'add the ns
            strNsName = strNsName & IIf(j = 0, "", CStr(j))
            ' The array is grown by one, keeping its contents, and the new entry goes in the last
            ' slot.
            ReDim Preserve strNssArray(UBound(strNssArray) + 1)
            strNssArray(UBound(strNssArray)) = strNsName & ":" & strNsUri
        End If
L0:
    End Sub


    ''' <summary>
    ''' Returns the prefix declared on the root element for a URI. It returns "" for the default
    ''' namespace, and "[none]" (or "") when no declaration matches. URI comparisons here are
    ''' case-insensitive.
    ''' </summary>
    Public Function GetNsNameByUri(ByRef objDocElement As IXMLDOMElement, ByRef strUri As String, Optional ByVal blnIdentifyNoneMatch As Boolean = False) As String
        Dim objAttrib As IXMLDOMAttribute
        Dim strTransit() As String
        Dim lngI As Long

        GetNsNameByUri = IIf(strUri <> "" And blnIdentifyNoneMatch, "[none]", "")
        For Each objAttrib In objDocElement.attributes
            If (objAttrib.name = "xmlns" Or objAttrib.prefix = "xmlns") And objAttrib.value = strUri Then
                ' A default-namespace declaration (xmlns="...") yields "", and xmlns:p="..."
                ' yields "p". Either way, the text fallback below is skipped.
                If objAttrib.baseName <> "xmlns" Then GetNsNameByUri = objAttrib.baseName Else GetNsNameByUri = ""
                GoTo L1
            End If
        Next objAttrib
        'as the XSLT processor fails to return the proper prefix, we'll seek for it in the root element, which we cut out from the rest of the file:
        strTransit = Split(SubstrAfter(SubstrBefore(objDocElement.xml, ">"), " "), """")
        For lngI = 1 To UBound(strTransit)
            If Trim(strTransit(lngI)) = strUri And StartsWith(Trim(strTransit(lngI - 1)), "xmlns") Then
                'bude v dalsi casti retezce to, co nas zajima
                GetNsNameByUri = Replace(Replace(SubstrAfter(Trim(strTransit(lngI - 1)), "xmlns"), "=", ""), ":", "")
                Exit For
            End If
        Next lngI
L1:

    End Function

End Class
