' Helpers that place elements in MSXML documents, create, copy and remove local folders and files,
' and send copies and uploads to FTP or HTTP targets when a path starts with "ftp:" or "http(s):".
' Because of Option Compare Text, string comparisons with = and Select Case here ignore case, so
' "FTP:" and "ftp:" are treated alike. MakeFolderWay and CopyFile test the path kind first, and
' only local paths reach MkDir or FileCopy. Failures mostly come back as False, Nothing or an
' empty string, with the message left in mstrError where the code sets it. UploadAttachByHttp
' packs a file with ReadBinaryFileIntoBase64 and sends it through the client's SaveSingleFile; on
' a lock error it uploads a copy saved under a name from GetHiddenAlterFile.
Option Compare Text

Imports MSXML2
Imports edtFtpnet
Imports System.IO
Imports System.Activator

Partial Class CReplicUtilities


    ''' <summary>
    ''' Copies the string one character at a time and replaces only the delimiters outside
    ''' apostrophe-quoted parts. For example, "a,'b,c',d" with delimiter "," and translation ";"
    ''' gives "a;'b,c';d".
    ''' </summary>
    Public Function TranslateNonAposDelimter(ByRef strString As String, ByRef strDelim As String, ByRef strTranslTo As String) As String

        TranslateNonAposDelimter = ""
        If strDelim = "" Then
            strDelim = ","
        End If
        ' strDelim is ByRef, so the caller's variable becomes "," when it was empty and is cut to
        ' its first character. For example, ";|" becomes ";".
        strDelim = Left$(strDelim, 1)

        Dim blnInAposition As Boolean
        Dim strChar As String

        Dim intPos As Integer

        For intPos = 1 To Len(strString)
            strChar = Mid$(strString, intPos, 1)
            Select Case strChar
                ' This case is tested before the apostrophe case. If the delimiter is "'", every
                ' apostrophe is translated and the quoted state never toggles.
                Case strDelim
                    If blnInAposition Then
                        TranslateNonAposDelimter = TranslateNonAposDelimter & strChar
                    Else
                        TranslateNonAposDelimter = TranslateNonAposDelimter & strTranslTo
                    End If
                Case "'"
                    ' Each apostrophe flips the quoted state and is always kept. An unbalanced
                    ' apostrophe leaves the rest of the string quoted, so no later delimiter is
                    ' translated.
                    blnInAposition = IIf(blnInAposition, False, True)
                    TranslateNonAposDelimter = TranslateNonAposDelimter & "'"
                Case Else
                    TranslateNonAposDelimter = TranslateNonAposDelimter & strChar
            End Select
        Next

    End Function

    ''' <summary>
    ''' Creates every missing folder along the path, one level at a time. Each Exit Function returns
    ''' the default False, for example on an empty path or a missing first folder. With
    ''' blnWithFileNameToExcept set, the last segment is treated as a file name and is not created.
    ''' </summary>
    Public Function MakeFolderWay(ByVal strFolderWay As String,
            Optional ByRef blnNotTreatException As Boolean = False,
            Optional ByRef blnWithFileNameToExcept As Boolean = False) As Boolean

        ' FTP paths go to PrepareFtpFolder along with the file-name flag. HTTP paths return True
        ' and nothing is created.
        If LCase(Left(strFolderWay, 4)) = "ftp:" Then
            Return PrepareFtpFolder(strFolderWay, blnWithFileNameToExcept)
        ElseIf IsItHttpPath(strFolderWay) Then
            'we support only creating ftp folders
            Return True
        End If

        strFolderWay = Trim(strFolderWay)
        If strFolderWay = "" Then
            Exit Function
        End If
        ' Collapses doubled backslashes after the first character, so the leading "\\" of a UNC
        ' path survives. For example, "C:\a\\b" becomes "C:\a\b".
        If InStr(Mid$(strFolderWay, 2), "\\") Then
            strFolderWay = Left$(strFolderWay, 1) & Mid$(strFolderWay, 2).Replace("\\", "\")
        End If

        ' Without this, Split would give an empty last segment.
        If Right$(strFolderWay, 1) = "\" Then
            strFolderWay = Mid$(strFolderWay, 1, Len(strFolderWay) - 1)
        End If

        Dim i As Short
        Dim astrFoldr() As String
        Dim strFldrWay As String
        Dim intStartPoint As Short
        ' A UNC path such as "\\srv\share\x" splits into "\\srv", "share" and "x". The server and
        ' share are joined as the start, and creation begins at index 2. A path without a share
        ' part returns False.
        If Left(strFolderWay, 2) = "\\" Then
            astrFoldr = Split(Mid$(strFolderWay, 3), "\")
            astrFoldr(0) = "\\" & astrFoldr(0)
            If UBound(astrFoldr) >= 1 Then
                strFldrWay = astrFoldr(0) & "\" & astrFoldr(1)
                intStartPoint = 2
            Else
                Exit Function
            End If
        Else
            ' Folders are separated by "\" or "/", the latter as file dialogs give them under Mono.
            astrFoldr = Split(Replace(strFolderWay, "/", "\"), "\")
            intStartPoint = 1
            ' A path from the root, "/tmp/a", starts at its first folder, "/tmp".
            If astrFoldr(0) = "" And UBound(astrFoldr) >= 1 Then
                ' For "/tmp/a", Split gives "", "tmp" and "a". The first entry becomes "/tmp" and
                ' the loop starts at "a", so the path built is "/tmp\a".
                astrFoldr(0) = Left(strFolderWay, 1) & astrFoldr(1)
                intStartPoint = 2
            End If
            ' The first folder, a drive root or root folder, must already exist. Otherwise nothing
            ' is created and the result is False.
            If MyDir(astrFoldr(0), FileAttribute.Directory) = "" Then
                Exit Function
            End If
            strFldrWay = astrFoldr(0)
        End If

        ' For example, "C:\a\b\f.txt" with the file-name flag creates C:\a, then C:\a\b, and stops
        ' before f.txt.
        For i = intStartPoint To UBound(astrFoldr)
            If blnWithFileNameToExcept And i = UBound(astrFoldr) Then
                Exit For
            Else
                strFldrWay = strFldrWay & "\" & astrFoldr(i)
                If MyDir(strFldrWay, FileAttribute.Directory) = "" Then
                    Try
                        MkDir(strFldrWay)
                    Catch ex As Exception
                        ' A failed MkDir stops at that level and returns False.
                        Return False
                    End Try
                End If
            End If
        Next i

        ' Also reached when every level already existed.
        Return True


    End Function


    Public Sub AppendPart(ByRef objPartElm As IXMLDOMElement, _
            ByRef objJoinDoc As DOMDocument60, _
            Optional ByRef blnCloneNd As Boolean = False)
        ' this function appends (or a copy of) an element from any doc to the parent doc

        If objPartElm Is Nothing Then Exit Sub
        If objJoinDoc Is Nothing Then Exit Sub


        ' Without cloning, appendChild moves the node itself, detaching it from its current
        ' parent. A deep clone leaves the source untouched. objJoinDoc must already have a root
        ' element.
        If blnCloneNd Then
            objJoinDoc.documentElement.appendChild(objPartElm.cloneNode(True))
        Else
            objJoinDoc.documentElement.appendChild(objPartElm)
        End If


    End Sub

    ''' <summary>
    ''' Builds a delimited list in the caller's variable. For example, "" plus "a" gives "a", then
    ''' "a" plus "b" with ";" gives "a;b". An empty appendage still adds the delimiter.
    ''' </summary>
    Public Sub AppendTxt(ByRef strOrigText As String, ByRef strAppendage As String, ByRef strDelimiter As String)


        If strOrigText = "" Then
            strOrigText = strAppendage
        Else
            strOrigText = strOrigText & strDelimiter & strAppendage
        End If

    End Sub
    ''' <summary>
    ''' The XPath is evaluated relative to objElement, and each match is removed from its own
    ''' parent, so descendants at any depth can be removed. Any exception ends the loop silently,
    ''' possibly after some nodes were already removed. Examples are a bad expression, a null
    ''' element, or a match that is not an element.
    ''' </summary>
    Public Sub RemoveChildren(ByRef objElement As IXMLDOMElement, ByVal strXPathToRemove As String)


        Dim objNds As IXMLDOMNodeList
        Dim objNd As IXMLDOMElement

        Try
            objNds = objElement.selectNodes(strXPathToRemove)

            For Each objNd In objNds
                objNd.parentNode.removeChild(objNd)
            Next objNd
        Catch ex As Exception

        End Try

    End Sub

    Public Function InsertElm(ByRef objPartElm As IXMLDOMElement, _
                        ByRef strName As String, _
                        Optional ByRef blnAsFirstChild As Boolean = False, _
                        Optional ByRef objBeforeElm As IXMLDOMElement = Nothing, _
                        Optional ByRef strNsUri As String = "", _
                        Optional ByRef blnRemovePrefix As Boolean = False) As IXMLDOMElement
        ' this function inserts an element on end of subNd collection 
        '  or at beginning of subnd collection if blnAsFirstChild is true
        Dim objNewE As IXMLDOMElement
        Dim objBeforeNd As IXMLDOMNode

        InsertElm = Nothing

        If objPartElm Is Nothing Then
            Exit Function
        End If
        If IsDBNull(objPartElm) Or strName = "" Then
            Exit Function
        End If
        If objPartElm.nodeType <> DOMNodeType.NODE_ELEMENT Then      '1=element node
            Exit Function
        End If

        If IsNothing(objBeforeElm) Then objBeforeElm = Nothing

        ' A prefix is mapped to a namespace only when no URI is passed and the colon is not the
        ' first character. For example, "xsd:element" gets NsXsd. An unknown prefix returns
        ' Nothing, and strNsUri and strName are ByRef, so the caller sees the resolved URI and the
        ' stripped name.
        If InStr(strName, ":") > 1 And strNsUri = "" Then
            Select Case LCase(Left(strName, InStr(strName, ":") - 1))
                Case "pd" : strNsUri = RpTransfer.rpData.NsActProtD
                Case "xsd" : strNsUri = RpTransfer.rpData.NsXsd
                Case "cxd" : strNsUri = RpTransfer.rpData.NsBrimeriaDef
                Case "xsl" : strNsUri = RpTransfer.rpData.NsXslt
                Case "wsdl" : strNsUri = RpTransfer.rpData.NsWsdl
                Case Else : Exit Function
            End Select
            If blnRemovePrefix Then
                strName = SubstrAfter(strName, ":")
            End If
        End If

        ' objBeforeElm is ByRef, so the caller's variable receives this first child when it is an
        ' element.
        objBeforeNd = objBeforeElm
        ' blnAsFirstChild applies only when no reference element is given. With no children,
        ' firstChild is Nothing and the new element stays at the end.
        If blnAsFirstChild And objBeforeElm Is Nothing Then
            objBeforeNd = objPartElm.firstChild
            objBeforeElm = TryCast(objBeforeNd, IXMLDOMElement)
        End If

        ' objNewE is a fresh local and always Nothing here, so the element is always appended
        ' first and moved afterwards if a reference node exists.
        If objNewE Is Nothing Then
            ' With an empty URI the element has no namespace. With blnRemovePrefix set, the name
            ' has no prefix but the element is still in the resolved namespace.
            objNewE = objPartElm.appendChild(objPartElm.ownerDocument.createNode(DOMNodeType.NODE_ELEMENT, strName, strNsUri))
        End If

        'place of the new element:
        '   before the given element (or before the first child if blnAsFirstChild is true)
        '   else: at end of sub object childNode collection  (= default)

        If Not objBeforeNd Is Nothing Then
            ' insertBefore is called on the reference node's own parent, so the element lands next
            ' to objBeforeElm wherever it sits. The node that was appended above is moved, not
            ' copied.
            objNewE = objBeforeNd.parentNode.insertBefore(objNewE, objBeforeNd)
        End If

        InsertElm = objNewE


    End Function


    Public Function InsertElmAndAttr(ByRef objPartElm As IXMLDOMElement, _
                    ByRef strElmName As String, _
                    ByRef strAttrName As String, _
                    ByRef strAttrValue As String, _
                    Optional ByRef blnUniqAttrib As Boolean = False, _
                    Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        ' this function inserts an element + attrib to it on end of subNd collection 
        '  or at beginning of subnd collection if blnAsFirstChild is true
        Dim objNewE As IXMLDOMElement

        InsertElmAndAttr = Nothing


        ' An empty parent, attribute name or element name returns Nothing without changing
        ' anything.
        If objPartElm Is Nothing Then

        ElseIf strAttrName = "" Then

        ElseIf strElmName = "" Then

        Else

            If blnUniqAttrib Then

                ' The value is written as an XPath string literal.
                ' Only direct children named strElmName are searched; a match is returned instead
                ' of adding a duplicate.
                objNewE = objPartElm.selectSingleNode(strElmName & "[@" & strAttrName & "=" & XPathLiteral(strAttrValue) & "]")
                ' An existing match is returned as is, and its position is not changed by
                ' blnAsFirstChild.
                If Not objNewE Is Nothing Then GoTo Exit1
            End If

            ' Passes no namespace, so a prefixed name relies on InsertElm's prefix table.
            objNewE = InsertElm(objPartElm, strElmName, blnAsFirstChild)
            objNewE.setAttribute(strAttrName, strAttrValue)

        End If
Exit1:
        InsertElmAndAttr = objNewE


    End Function

    ' Builds an XPath string literal for the given value, quoting it so that any
    ' apostrophes or double quotes inside it are kept as text.
    Public Function XPathLiteral(ByVal objValue As Object) As String
        ' Concatenating with "" turns Nothing into an empty string. "ab" becomes 'ab', and "it's"
        ' becomes "it's" in double quotes. For a'b"c the result is concat('a',"'",'b"c').
        Dim strValue As String = "" & objValue
        If InStr(strValue, "'") = 0 Then Return "'" & strValue & "'"
        If InStr(strValue, """") = 0 Then Return """" & strValue & """"
        Return "concat('" & strValue.Replace("'", "',""'"",'") & "')"
    End Function


    ''' <summary>
    ''' Returns the server's path for the attachment, or "" with mstrError set. The file is sent as
    ''' an attachment with exceptions handled. An unreadable or empty file gives empty content, and
    ''' SaveSingleFile returns "" for that at once.
    ''' </summary>
    Public Function UploadAttachByHttp(ByRef strFolder As String, ByRef strFile As String) As String
        Dim strOk, strAlternName As String

        With ftTransfer.fTools.Client
            strOk = .SaveSingleFile(RpTransfer.rpU.ReadBinaryFileIntoBase64(strFolder & "\" & strFile), "base64", strFile, , True, True)
        End With

        If strOk = "" Then
            If CBool(RpTransfer.rpU.LockError) Then
                ' On a lock error, the file is copied to a free underscore-prefixed name in the
                ' same folder, and that copy is read instead.
                strAlternName = GetHiddenAlterFile(strFolder, strFile)
                If RpTransfer.rpU.CopyFile(strFolder & "\" & strFile, strFolder & "\" & strAlternName) Then


                    With ftTransfer.fTools.Client
                        ' The copy's bytes are uploaded under the original name strFile.
                        strOk = .SaveSingleFile(RpTransfer.rpU.ReadBinaryFileIntoBase64(strFolder & "\" & strAlternName), "base64", strFile, , True, True)
                    End With

                    ' The copy is removed whether or not the upload succeeded.
                    RpTransfer.rpU.RemoveFile(strFolder & "\" & strAlternName)

                Else
                    mstrError = ftTransfer.ftLang("CUtils", 6, 2, 1) _
                    & strFile & ftTransfer.ftLang("CUtils", 6, 2, 2) _
                    & strFolder & ftTransfer.ftLang("CUtils", 6, 2, 3)
                    Exit Function
                End If
                If strOk = "" Then
                    mstrError = ftTransfer.ftLang("CUtils", 6, 2, 1) _
                    & strFile & ftTransfer.ftLang("CUtils", 6, 2, 2) _
                    & strFolder & ftTransfer.ftLang("CUtils", 6, 3, 1)
                Else
                End If
            Else
                mstrError = ftTransfer.ftLang("CUtils", 6, 2, 1) _
                & strFile & ftTransfer.ftLang("CUtils", 6, 2, 2)
            End If
        Else
        End If

        Return strOk



    End Function

    Public Function GetHiddenAlterFile(ByRef strFolder As String, ByVal strOrigFileName As String) As String



        ' Adds underscores until no file of that name exists. "a.txt" becomes "_a.txt", or
        ' "__a.txt" if "_a.txt" is taken. Only the name is returned, not the folder.
        If MyDir(strFolder & "\_" & strOrigFileName, FileAttribute.Normal) <> "" Then
            Return GetHiddenAlterFile(strFolder, "_" & strOrigFileName)
        Else
            Return "_" & strOrigFileName
        End If


    End Function

    Public Function ApndTextNd(ByRef objParNode As IXMLDOMNode, ByRef strText As String) As IXMLDOMNode
        ApndTextNd = Nothing
        If objParNode Is Nothing Then Exit Function

        ' The text node goes after any existing children and is returned, so callers can edit it
        ' later.
        ApndTextNd = objParNode.appendChild(objParNode.ownerDocument.createTextNode(strText))

    End Function

    Public Function InsertRootChElm(ByRef objAnyElm As IXMLDOMElement, ByRef strName As String) As IXMLDOMElement


        InsertRootChElm = Nothing
        If objAnyElm Is Nothing Then Exit Function
        If strName = "" Then Exit Function
        ' objAnyElm only leads to its document. The new element, without a namespace, is always
        ' appended as the last child of the root, wherever objAnyElm sits.
        InsertRootChElm = objAnyElm.ownerDocument.documentElement.appendChild(objAnyElm.ownerDocument.createElement(strName))

    End Function
    Public Function RemoveFolder(ByRef strDestin As String) As Boolean

        RemoveFolder = False
        If strDestin = "" Then Exit Function

        Try
            Dim fso As Object
            ' Late-bound Scripting.FileSystemObject. DeleteFolder removes the folder together with
            ' its contents, and any error returns False.
            fso = CreateObject("scripting.fileSystemObject")
            fso.DeleteFolder(strDestin)
        Catch ex As Exception
            Exit Function
        End Try


        Return True


    End Function
    Public Function RemoveFile(ByRef strDestin As String) As Boolean

        RemoveFile = False
        If strDestin = "" Then Exit Function
        Try
            ' Kill accepts wildcards, so a pattern such as "*.tmp" deletes every match. An error
            ' or an empty path returns False.
            Kill(strDestin)
        Catch ex As Exception
            Exit Function
        End Try

        Return True


    End Function

    Public Function ForceCopy(ByRef fromPath As String, ByRef toPath As String, _
            Optional ByRef blnNoForce As Boolean = False) As Boolean

        Dim intTries As Short
        On Error GoTo 0
        If fromPath = "" Or toPath = "" Then
            Exit Function
        End If

        ' Both files must already exist, so this only overwrites an existing target. Otherwise it
        ' returns False.
        If MyDir(fromPath, FileAttribute.Normal) = "" Or MyDir(toPath, FileAttribute.Normal) = "" Then
            Exit Function
        End If

restart:
        ' The handler is re-armed on every pass through restart, because Resume clears the active
        ' error.
        On Error GoTo retry
        FileCopy(fromPath, toPath)
        On Error GoTo 0

        Return True

retry:
        Application.DoEvents()
        On Error GoTo 0
        intTries += 1
        ' intTries counts failures, so there are at most 101 attempts, with DoEvents between them.
        ' blnNoForce gives up after the first failure, returning False.
        If intTries > 100 Or blnNoForce Then
            Exit Function
        End If
        Resume restart

    End Function

    Public Function IsItHttpPath(ByRef strPath As String) As Boolean
        Dim strPrefix As String
        strPrefix = LCase(SubstrBefore(strPath, ":"))
        If strPrefix = "http" OrElse strPrefix = "https" Then
            Return True
        Else
            Return False
        End If
    End Function


    Public Function CopyFile(ByRef fromPath As String, ByRef toPath As String, _
        Optional ByVal blnCombinAuth As Boolean = False) As Boolean

        CopyFile = False

        ' The source must be local. FTP or HTTP sources return False.
        If LCase(Left(fromPath, 4)) = "ftp:" Then Exit Function
        If IsItHttpPath(fromPath) Then Exit Function
        If blnCombinAuth = False Then
            ' A False argument is replaced by the configured server setting, so a caller cannot
            ' force it off.
            blnCombinAuth = RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvCombAuth
        End If

        If mblnSpecProt Then ProtocolSpec.AddLine("Copiing file " & fromPath & " to " & toPath, False, "")
        If LCase(Left(toPath, 4)) = "ftp:" Then
            Dim ftpCopy As CdatFtpGate
            ftpCopy = GetFtpGate(toPath)
            If ftpCopy Is Nothing Then Exit Function
            Dim astrFromPath() As String
            Dim astrToPath() As String
            astrFromPath = GetFileNmAndWay(fromPath)
            astrToPath = GetFileNmAndWay(toPath)
            Return ftpCopy.UpLoadFile(astrFromPath(0), astrToPath(0), astrToPath(1), False)

        ElseIf IsItHttpPath(toPath) Then

            Dim myClient As CDatClient = GetHttpClient(toPath, blnCombinAuth)
            If myClient Is Nothing Then Exit Function
            ' A login is attempted only when the client is offline, and a failed login returns
            ' False.
            If Not myClient.OnLine Then
                If Not myClient.LoginToServer(True) Then Exit Function
            End If
            Dim astrFromPath() As String
            Dim astrToPath() As String
            astrFromPath = GetFileNmAndWay(fromPath)
            astrToPath = GetFileNmAndWay(toPath)
            Return myClient.UpLoadFileByHttp(astrFromPath(0), astrToPath(0), astrToPath(1), False)
        Else
            Try
                FileCopy(fromPath, toPath)
                CopyFile = True
            Catch ex As Exception
                ' Local copy errors leave their message in mstrError. FTP and HTTP results come
                ' straight from the gate or client.
                mstrError = ex.Message
                CopyFile = False
            End Try
        End If

    End Function

    Public Function ReadBinaryFileIntoBase64(ByVal strFileRef As String) As String

        ReadBinaryFileIntoBase64 = ""
        mblnLockErr = False
        Try
            ' The whole file is read into memory. Both an empty file and a read failure return "".
            Dim bytes() As Byte = My.Computer.FileSystem.ReadAllBytes(strFileRef)
            ReadBinaryFileIntoBase64 = Convert.ToBase64String(bytes, 0, bytes.Length)
        Catch ex As Exception
            mstrError = ex.Message
            ' The lock flag is reset on each call and set only when the exception's HResult equals
            ' this one value.
            mblnLockErr = IIf(ex.HResult = -2147024864, True, False)
        End Try

    End Function
    Public Function GetHttpSubfolder(ByRef strRef As String) As Object

        If IsItHttpPath(strRef) Then
            If InStr(strRef, "\") > 0 Then
                GetHttpSubfolder = strRef.Replace("\", "/")
            Else
                GetHttpSubfolder = strRef
            End If
            GetHttpSubfolder = SubstrAfter(Trim(GetHttpSubfolder).Substring(8), "/")
        Else
            If InStr(strRef, "\") > 0 Then
                GetHttpSubfolder = strRef.Replace("\", "/")
            Else
                GetHttpSubfolder = strRef
            End If
            ' For other paths only separators change and one leading slash is dropped. For
            ' example, "\docs\x.pdf" becomes "docs/x.pdf".
            If Left(GetHttpSubfolder, 1) = "/" Then
                GetHttpSubfolder = GetHttpSubfolder.Substring(1)
            End If
        End If

    End Function
    ''' <summary>
    ''' Sends the content as request/save-file with name, file-type and optional path and attach
    ''' attributes. It returns the attachment path from the reply, or "ok". Empty content returns ""
    ''' at once.
    ''' </summary>
    Public Function SaveSingleFile(ByRef strContent As String, _
                                        ByVal strFileType As String, _
                                        Optional ByVal strFileName As String = "", _
                                        Optional ByRef strPath As String = "", _
                                        Optional ByVal blnAsAttach As Boolean = False, _
                                        Optional ByRef blnTreatException As Boolean = False, _
                                        Optional ByRef objResDom As DOMDocument60 = Nothing, _
                                        Optional ByVal blnSetXmlPrefix As Boolean = False) As String
        If objResDom Is Nothing Then
            objResDom = New DOMDocument60
        End If
        Dim objReqElm, objElm As IXMLDOMElement
        mstrError = ""
        SaveSingleFile = ""
        If strContent = "" Then Exit Function

        ' With blnTreatException, errors jump to Exception1, leave the message in mstrError and
        ' return "". Otherwise they reach the caller.
        If blnTreatException Then On Error GoTo Exception1


        objResDom.setProperty("SelectionLanguage", "XPath")
        objResDom.async = False
        ' A passed objResDom must have no root element yet. Being ByRef, it hands the server's
        ' answer back to the caller.
        objReqElm = objResDom.appendChild(objResDom.createElement("request"))
        objElm = objReqElm.appendChild(objResDom.createElement("save-file"))
        objElm.setAttribute("name", strFileName)
        objElm.setAttribute("file-type", strFileType)
        If strPath <> "" Then objElm.setAttribute("path", strPath)
        If blnAsAttach Then objElm.setAttribute("attach", "true")
        objElm.text = strContent

        objElm = QuavarelClient.GetXMLFromServer(objElm, , blnTreatException, , , objResDom, blnSetXmlPrefix)
        ' Re-armed after the server call, which gets the same flag.
        If blnTreatException Then On Error GoTo Exception1



        ' MSXML gives DBNull for a missing attribute, so only a present type of "error" raises.
        ' Error 55 carries the localized text and the reply XML.
        If Not IsDBNull(objElm.getAttribute("type")) Then
            If LCase(objElm.getAttribute("type")) = "error" Then
                Err.Raise(55, , RpTransfer.rpLang("CDatClient", 3, 4, 1, False, "", False) & strFileName & RpTransfer.rpLang("CDatClient", 3, 4, 2, False, "", False) & vbCrLf & objElm.xml)
            End If
        End If

        If blnAsAttach Then
            ' Returns the path attribute of the reply element's first child.
            SaveSingleFile = RpTransfer.rpU.GetAttribute(objElm.firstChild, "path")
        Else
            SaveSingleFile = "ok"
        End If

        If blnTreatException Then On Error GoTo 0

        Exit Function

Exception1:
        mstrError = Err.Description
        On Error GoTo 0

    End Function
    Public Function PrepareFolder(ByRef strPath As String) As Boolean
        Dim blnDummy As Boolean
        If MyDir(strPath, FileAttribute.Normal) = "" Then
            ' The same variable goes into both ByRef flags, and both stay False, so the last
            ' segment is created as a folder too.
            Return MakeFolderWay(strPath, blnDummy, blnDummy)
        Else : Return True
        End If

    End Function

    ''' <summary>
    ''' Keeps two cached gates, web and dad. A gate whose HostDomain matches the path's host wins,
    ''' checking web first. Next comes a gate with an empty HostDomain, and a missing gate is
    ''' created. Non-FTP paths return Nothing. For example, with a web gate on host A and no dad
    ''' gate, a path on host B creates the dad gate.
    ''' </summary>
    Public Function GetFtpGate(ByRef strPath As String) As CdatFtpGate
        GetFtpGate = Nothing
        If LCase(Left(strPath, 4)) <> "ftp:" Then Exit Function

        If Not mobjFtpWebGate Is Nothing Then
            If mobjFtpWebGate.HostDomain = GetHostFromFtpPath(strPath) Then
                GetFtpGate = mobjFtpWebGate
            End If
        End If
        If GetFtpGate Is Nothing Then
            If Not mobjFtpDadGate Is Nothing Then
                If mobjFtpDadGate.HostDomain = GetHostFromFtpPath(strPath) Then
                    GetFtpGate = mobjFtpDadGate
                End If
            End If
        End If
        If GetFtpGate Is Nothing Then
            If Not mobjFtpWebGate Is Nothing Then
                If mobjFtpWebGate.HostDomain = "" Then
                    GetFtpGate = mobjFtpWebGate
                End If
            Else
                ' A new gate is created and cached here without checking its host. The dad gate is
                ' looked at only when a web gate already exists with another host.
                mobjFtpWebGate = New CdatFtpGate
                GetFtpGate = mobjFtpWebGate
            End If
        End If
        If GetFtpGate Is Nothing Then
            If Not mobjFtpDadGate Is Nothing Then
                If mobjFtpDadGate.HostDomain = "" Then
                    GetFtpGate = mobjFtpDadGate
                End If
            Else
                mobjFtpDadGate = New CdatFtpGate
                GetFtpGate = mobjFtpDadGate
            End If
        End If

    End Function


End Class
