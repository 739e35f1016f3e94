' Copies XML namespace declarations between MSXML elements, splits host and directory parts out of
' FTP and HTTP path strings, checks whether a URL's host answers a ping, and reports the state of
' two server client objects plus settings held on the main form. Namespaces travel as prefix:uri
' strings: GetNsList parses one start tag, ColectBranchNss extends that up through the ancestor
' elements, and ProvideAllXmlnsAttribsFromTo uses both to add what the target lacks. The host
' check leaves its failure text in mstrError, which is read back through sError. Option Compare
' Text makes every = and <> string comparison here case-insensitive, including namespace URIs and
' prefixes.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.Xml
Imports MSXML2

Partial Friend Class CReplicUtilities


    ''' <summary>
    ''' Returns True once each namespace URI declared on objFromRootElm's start tag is also declared
    ''' on objToElem, and leaves the default False when either element is Nothing. A URI already
    ''' declared on the target under any prefix counts as present, because only URIs are compared in
    ''' that test.
    ''' </summary>
    Public Function ProvideAllXmlnsAttribsFromTo(ByRef objFromRootElm As IXMLDOMElement, _
                                                 ByRef objToElem As IXMLDOMElement) As Boolean

        If objFromRootElm Is Nothing Or objToElem Is Nothing Then Exit Function

        Dim strNss() As String = GetNsList(objFromRootElm)
        Dim strCheckNss() As String = GetNsList(objToElem)
        Dim strPath As String, blnFound As Boolean, strNs As String

        Dim lngInit As Long, i As Long, strCounter As String
        Dim lngCounter As Long, blnAdded As Boolean

        For i = 0 To UBound(strNss)

            ' strNs is the URI part of a prefix:uri entry and is matched only against the URI
            ' parts of the target's entries.
            strNs = SubstrAfter(strNss(i), ":") : blnFound = False

            For lngCounter = 0 To UBound(strCheckNss)
                If strNs = SubstrAfter(strCheckNss(lngCounter), ":") Then blnFound = True : Exit For
            Next

            If blnFound = False Then


                ' lngInit counts failed attempts. The first attempt uses the bare prefix, and
                ' later attempts add lngInit + 1 as a suffix, so a clashing prefix a is retried as
                ' a2, then a3.
                lngInit = 0 : strCounter = "" : blnAdded = False
                strPath = SubstrBefore(strNss(i), ":")

                Do While blnAdded = False
                    If lngInit > 0 Then strCounter = lngInit + 1
                    Try
                        ' Creating a prefixed attribute in namespace strNs binds that prefix to
                        ' the URI on the target element, and that binding is how the declaration
                        ' gets added.
                        objToElem.setAttributeNode(objToElem.ownerDocument.createNode(XmlNodeType.Attribute, _
                        strPath & strCounter & ":uri", strNs))

                        ' setAttribute matches by qualified name, so it sets
                        ' RpTransfer.rpData.NsRmv as the value of the node just added.
                        objToElem.setAttribute(strPath & strCounter & ":uri", RpTransfer.rpData.NsRmv)
                        blnAdded = True

                    Catch ex As Exception

                        ' Only a prefix clash leads to another try with a new suffix. Any other
                        ' failure is rethrown unchanged, which ends the whole copy.
                        If Not IsNsPrefixClash(objToElem, strPath & strCounter, strNs) Then Throw
                        lngInit = lngInit + 1

                    End Try
                Loop

            End If

        Next

        ProvideAllXmlnsAttribsFromTo = True

    End Function

    Private Function IsNsPrefixClash(ByRef objElem As IXMLDOMElement, ByVal strPrefix As String, _
                                     ByVal strUri As String) As Boolean

        ' True when the prefix is already declared on the element or an ancestor with another URI.
        Dim strEntries() As String = ColectBranchNss(objElem)
        Dim j As Long

        ' strEntries is Nothing only when there is no element. An element without declarations
        ' yields an empty array whose UBound of -1 skips the loop.
        If strEntries Is Nothing Then Return False
        For j = 0 To UBound(strEntries)
            If SubstrBefore(strEntries(j), ":") = strPrefix And SubstrAfter(strEntries(j), ":") <> strUri Then Return True
        Next

        Return False

    End Function

    ''' <summary>
    ''' Returns the prefix:uri entries of objElem and of each ancestor element, nearest first,
    ''' because each level's list is passed up as the starting array of the next call. Duplicates
    ''' across levels are kept. Recursion stops at the first parent that is not an element, normally
    ''' the document node.
    ''' </summary>
    Public Function ColectBranchNss(ByRef objElem As IXMLDOMElement, _
                                    Optional ByVal strInitArr() As String = Nothing) As String()

        If objElem Is Nothing Then Exit Function

        ColectBranchNss = GetNsList(objElem, strInitArr)

        If Not objElem.parentNode Is Nothing Then _
        If objElem.parentNode.nodeType = DOMNodeType.NODE_ELEMENT Then ColectBranchNss = ColectBranchNss(objElem.parentNode, ColectBranchNss)

    End Function

    Public Function GetNsList(ByRef objElem As IXMLDOMElement, _
                              Optional ByVal strInitArr() As String = Nothing) As String()

        If objElem Is Nothing Then Exit Function

        Dim i As Long
        ' strNsArray starts empty, with a UBound of -1, so an element without declarations returns
        ' an empty array rather than Nothing.
        Dim strNsArray(0 To -1) As String, strNss() As String
        Dim strNS As String, strPath As String

        If Not strInitArr Is Nothing Then strNsArray = strInitArr

        ' Takes the serialized start tag up to the first >, drops the element name before the
        ' first space and splits on double quotes, so names and values alternate. For <e
        ' xmlns:a="u1" b="v"> the pieces are xmlns:a=, u1, a space-led b=, v and an empty tail.
        ' Index 0 becomes a:u1 and b is skipped.
        strNss = Split(SubstrAfter(SubstrBefore(objElem.xml, ">"), " "), """")

        ' Stepping by two visits only the attribute-name pieces, and stopping at UBound - 2 leaves
        ' out the piece after the last quote.
        For i = 0 To UBound(strNss) - 2 Step 2

            ' Only prefixed declarations match, so a default xmlns= declaration is not collected.
            If StartsWith(Trim(strNss(i)), "xmlns:") Then

                strPath = SubstrBefore(strNss(i), "=") : strNS = SubstrAfter(strPath, ":")

                ReDim Preserve strNsArray(0 To UBound(strNsArray) + 1)
                strNsArray(UBound(strNsArray)) = strNS & ":" & strNss(i + 1)

            End If

        Next

        GetNsList = strNsArray

    End Function

    ''' <summary>
    ''' Only the first character is checked. Codes 32 to 126 pass except 94 (the caret), other codes
    ''' fail, and an empty string passes. For example, A gives 65 and True, while a tab gives 9 and
    ''' False.
    ''' </summary>
    Public Function IsCharacterValid(ByVal strCharacter As String) As Boolean

        If Len(strCharacter) < 1 Then Return True

        Dim numCharCode As Short

        strCharacter = Left(strCharacter, 1)
        numCharCode = Asc(strCharacter)

        If numCharCode = 94 Then Return False
        If numCharCode >= 32 And numCharCode <= 126 Then Return True

        Return False

    End Function

    Public Function GetHostFromFtpPath(ByRef strPath As String) As String


        GetHostFromFtpPath = LCase(Trim(strPath)).Replace("://", ":").Replace(":\\", ":")
        If Left(GetHostFromFtpPath, 4) = "ftp:" Then GetHostFromFtpPath = RpTransfer.rpU.SubstrAfter(GetHostFromFtpPath, ":")
        If InStr(GetHostFromFtpPath, "\") > 0 Then GetHostFromFtpPath = GetHostFromFtpPath.Replace("\", "/")
        If InStr(GetHostFromFtpPath, "/") > 0 Then GetHostFromFtpPath = RpTransfer.rpU.SubstrBefore(GetHostFromFtpPath, "/")

    End Function

    Public Function GetDirRefFromFtpPath(ByRef strPath As String, Optional ByVal blnAsRelativeFromRoot As Boolean = False) As String


        GetDirRefFromFtpPath = Trim(strPath).Replace("://", ":").Replace(":\\", ":")
        If InStr(GetDirRefFromFtpPath, "\") > 0 Then GetDirRefFromFtpPath = GetDirRefFromFtpPath.Replace("\", "/")
        If InStr(GetDirRefFromFtpPath, "/") > 0 Then
            GetDirRefFromFtpPath = IIf(blnAsRelativeFromRoot = True, "", "/") & _
            RpTransfer.rpU.SubstrAfter(GetDirRefFromFtpPath, "/")
            If GetDirRefFromFtpPath = "/" Then GetDirRefFromFtpPath = ""
        Else
            GetDirRefFromFtpPath = ""
        End If

    End Function

    ''' <summary>
    ''' Uses the same steps as GetHostFromFtpPath, but strips an http: or https: scheme.
    ''' </summary>
    Public Function GetHostFromHttpPath(ByRef strPath As String) As String

        GetHostFromHttpPath = LCase(Trim(strPath)).Replace("://", ":").Replace(":\\", ":")
        If Left(GetHostFromHttpPath, 5) = "http:" Or Left(GetHostFromHttpPath, 6) = "https:" Then GetHostFromHttpPath = RpTransfer.rpU.SubstrAfter(GetHostFromHttpPath, ":")
        If InStr(GetHostFromHttpPath, "\") > 0 Then GetHostFromHttpPath = GetHostFromHttpPath.Replace("\", "/")
        If InStr(GetHostFromHttpPath, "/") > 0 Then GetHostFromHttpPath = RpTransfer.rpU.SubstrBefore(GetHostFromHttpPath, "/")

    End Function

    Public Function GetSrvAddrFromHttpPath(ByRef strPath As String) As String

        GetSrvAddrFromHttpPath = LCase(Trim(strPath)).Replace("\", "/")
        ' Anything without an http or https scheme returns an empty string.
        If Left(GetSrvAddrFromHttpPath, 5) <> "http:" And Left(GetSrvAddrFromHttpPath, 6) <> "https:" Then GetSrvAddrFromHttpPath = "" : Exit Function

        GetSrvAddrFromHttpPath = Left(GetSrvAddrFromHttpPath, 8) & SubstrBefore(GetSrvAddrFromHttpPath.Substring(8) & _
        "/", "/")

    End Function

    Public Function GetDirRefFromHttpPath(ByRef strPath As String, Optional ByVal blnAsRelativeFromRoot As Boolean = False) As String


        ' Parses HTTP paths with the same steps and results as GetDirRefFromFtpPath.
        GetDirRefFromHttpPath = Trim(strPath).Replace("://", ":").Replace(":\\", ":")
        If InStr(GetDirRefFromHttpPath, "\") > 0 Then GetDirRefFromHttpPath = GetDirRefFromHttpPath.Replace("\", "/")
        If InStr(GetDirRefFromHttpPath, "/") > 0 Then
            GetDirRefFromHttpPath = IIf(blnAsRelativeFromRoot = True, "", "/") & _
            RpTransfer.rpU.SubstrAfter(GetDirRefFromHttpPath, "/")
            If GetDirRefFromHttpPath = "/" Then GetDirRefFromHttpPath = ""
        Else
            GetDirRefFromHttpPath = ""
        End If

    End Function

    ''' <summary>
    ''' Returns False and sets mstrError when the network is down, when the Uri constructor rejects
    ''' sUrl (its exception is swallowed), or when the host does not answer a ping within 1500 ms.
    ''' mstrError is written only on failure, so after a success sError still holds its earlier
    ''' text.
    ''' </summary>
    Public Function IsUrlHostAvailable(ByRef sUrl As String) As Boolean

        Dim objUri As Uri

        IsUrlHostAvailable = False
        If My.Computer.Network.IsAvailable = False Then mstrError = _
        "Unavailable network." : Exit Function

        Try

            objUri = New Uri(sUrl)
            IsUrlHostAvailable = My.Computer.Network.Ping(objUri.Host, 1500)

        Catch ex As Exception

        End Try

        If IsUrlHostAvailable = False Then mstrError = _
        "Unavailable host server for " & sUrl & "."

    End Function

    Public Sub ClientLogOut()

        ' This goes through QuavarelClient, so it first creates or replaces the client to match
        ' the configured server name, then logs off.
        QuavarelClient.LogoffServer(True)

    End Sub

    Public Sub ClientHttpLogOut()

        mobjHttpClient.LogoffServer(True)

    End Sub

    Public ReadOnly Property sError() As String
        Get
            sError = mstrError
        End Get
    End Property

    Public ReadOnly Property ClientOnLine() As Boolean
        Get
            ' QuavarelClient always hands back a client, creating or replacing one first, so this
            ' reports a client matched to the current server setting.
            If QuavarelClient Is Nothing Then ClientOnLine = False Else _
            ClientOnLine = QuavarelClient.OnLine
        End Get
    End Property

    Public ReadOnly Property ClientHttpOnLine() As Boolean
        Get
            ' The HTTP properties read mobjHttpClient directly and never create it, so they give
            ' False or an empty address while it is Nothing.
            If mobjHttpClient Is Nothing Then ClientHttpOnLine = False Else _
            ClientHttpOnLine = mobjHttpClient.OnLine
        End Get
    End Property

    Public ReadOnly Property ClientSrvRunning() As Boolean
        Get
            If QuavarelClient Is Nothing Then ClientSrvRunning = False Else _
            ClientSrvRunning = QuavarelClient.Running
        End Get
    End Property

    Public ReadOnly Property ClientHttpSrvRunning() As Boolean
        Get
            If mobjHttpClient Is Nothing Then ClientHttpSrvRunning = False Else _
            ClientHttpSrvRunning = mobjHttpClient.Running
        End Get
    End Property

    Public ReadOnly Property ClientSrvEntered() As Boolean
        Get
            If QuavarelClient Is Nothing Then ClientSrvEntered = False Else _
            ClientSrvEntered = QuavarelClient.Entered
        End Get
    End Property

    Public ReadOnly Property ClientHttpSrvEntered() As Boolean
        Get
            If mobjHttpClient Is Nothing Then ClientHttpSrvEntered = False Else _
            ClientHttpSrvEntered = mobjHttpClient.Entered
        End Get
    End Property


    Public ReadOnly Property ClientUserAdmin() As Boolean
        Get
            If QuavarelClient Is Nothing Then ClientUserAdmin = False Else _
            ClientUserAdmin = QuavarelClient.UserIsAdmin
        End Get
    End Property

    Public ReadOnly Property ClientHttpUserAdmin() As Boolean
        Get
            If mobjHttpClient Is Nothing Then ClientHttpUserAdmin = False Else _
            ClientHttpUserAdmin = mobjHttpClient.UserIsAdmin
        End Get
    End Property

    Public ReadOnly Property ClientServerAddress() As String
        Get
            If QuavarelClient Is Nothing Then ClientServerAddress = "" Else _
            ClientServerAddress = QuavarelClient.FxnServerAddress
        End Get
    End Property

    Public ReadOnly Property ClientHttpServerAddress() As String
        Get
            If mobjHttpClient Is Nothing Then ClientHttpServerAddress = "" Else _
            ClientHttpServerAddress = mobjHttpClient.FxnServerAddress
        End Get
    End Property

    Public ReadOnly Property ClientFtpFailed() As Boolean
        Get
            ClientFtpFailed = mblnFtpFailed
        End Get
    End Property

    Public ReadOnly Property LockError() As String
        Get
            LockError = mblnLockErr
        End Get
    End Property

    Private ReadOnly Property ProtocolSpec() As CDatTxtProtocol
        Get
            ' Fills in the default spec-prot.txt destination only while Destination is empty, so
            ' any destination set earlier is kept.
            If mobjSpecProt.Destination = "" Then mobjSpecProt.Destination = _
            RpTransfer.rpSettings.AppSettings.BasicReplicFoldersSystem & "\spec-prot.txt"
            ProtocolSpec = mobjSpecProt
        End Get
    End Property

    Private ReadOnly Property QuavarelClient() As CDatClient
        Get
            ' Reading this may log off and replace the client whenever the configured server name
            ' changes (compared ignoring case). Every QuavarelClient-based property and ClientLogOut go
            ' through here, so merely reading ClientOnLine can trigger it.
            If mobjClient Is Nothing Then mobjClient = New CDatClient
            If mobjClient.FxnServerAddress <> RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvName Then
                ' An online client is logged off before it is replaced, so its server session is
                ' closed first.
                If mobjClient.OnLine Then mobjClient.LogoffServer(True)
                mobjClient = New CDatClient
                mobjClient.FxnServerAddress = RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvName
                ' Combined auth and server type are read only when a client is created, so
                ' changing just those settings has no effect until the server name changes.
                mobjClient.FxnCombinatedAuth = RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvCombAuth
                mobjClient.FxnServerType = RpTransfer.rpSettings.AppSettings.CreatingDADFxnSrvType
            End If
            QuavarelClient = mobjClient
        End Get
    End Property

    Private ReadOnly Property QuavarelAdmClient() As CDatClient
        Get
            ' The admin client is created once and not refreshed, so later setting changes do not
            ' reach it. Combined auth is on only when OthAdminAppAuth equals combine, in any
            ' letter case.
            If mobjAdmCl Is Nothing Then
                mobjAdmCl = New CDatClient
                mobjAdmCl.FxnServerAddress = RpTransfer.rpSettings.System_Renamed.OthAdminAppRef
                mobjAdmCl.FxnCombinatedAuth = (RpTransfer.rpSettings.System_Renamed.OthAdminAppAuth = "combine")
                mobjAdmCl.FxnServerType = glbFxnMarshaller
            End If
            QuavarelAdmClient = mobjAdmCl
        End Get
    End Property

    Public Function TreatWithAnInvalidEndSlash(ByVal strPath As String) As String

        ' Trims the path, then removes at most one trailing / or \, so dir// becomes dir/.
        TreatWithAnInvalidEndSlash = Trim(strPath)
        If Right(TreatWithAnInvalidEndSlash, 1) = "/" Or Right(TreatWithAnInvalidEndSlash, 1) = "\" Then _
        TreatWithAnInvalidEndSlash = Mid(TreatWithAnInvalidEndSlash, 1, Len(TreatWithAnInvalidEndSlash) - 1)

    End Function

    Public Property AstWorkFld() As String
        Get
            ' My.Forms creates the default main-form instance if none exists yet, so reading this
            ' can create that form.
            AstWorkFld = My.Forms.frmMain.AstWorkFld
        End Get
        Set(ByVal value As String)
            My.Forms.frmMain.AstWorkFld = value
        End Set
    End Property

    Public ReadOnly Property AstSingleMode() As Boolean
        Get
            AstSingleMode = My.Forms.frmMain.AstSingleMode
        End Get
    End Property

    Public ReadOnly Property AstDefServerAddress() As String
        Get
            AstDefServerAddress = My.Forms.frmMain.AstDefServerAddress
        End Get
    End Property

    ''' <summary>
    ''' The setter discards its value, and the getter goes through QuavarelClient, so reading this
    ''' may log off and replace the current client.
    ''' </summary>
    Friend Property AstQuavarelClient() As CDatClient
        Get
            AstQuavarelClient = QuavarelClient
        End Get
        Set(ByVal value As CDatClient)
        End Set
    End Property

End Class
