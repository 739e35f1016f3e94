' Option Compare Text makes every plain string comparison in this file case-insensitive, including
' the "ftp:" prefix tests, language-code lookups and the "(ver" check. The class caches
' per-language XML files, checks that the model server and its FTP and HTTP targets are reachable
' before replication, and supplies helpers for XML attribute edits, slash-separated element
' references and small numeric work. LangDynFile loads the language cache lazily through
' LangDynLoad. CheckServerLogin runs CheckFtpServerLogin and then CheckHttpServerLogin, which
' share mstrError and mblnFtpFailed. GetElemRefGnrl builds the absolute references that
' GetRelRefBetweenGnrl and JoinRelRefToAbs convert between.
Option Compare Text

Partial Friend Class CReplicUtilities
    ''Model-Communication elements - START
    Private mobjAdmCl As CDatClient = Nothing '--Admin-port on Model-server
    Private mobjClient As CDatClient = Nothing
    Private mobjHttpClient As CDatClient = Nothing '--Server for hHTTP communication
    ''' <summary>
    ''' Holds the text of the last failure. The FTP and HTTP checks only write it when they fail;
    ''' SendProposalWebDir also clears it on success.
    ''' </summary>
    Private mstrError As String = ""
    ''' <summary>
    ''' Not read or written by any method in this file.
    ''' </summary>
    Private mstrTestedDir As String '--Used in Synchronizations to remember at what drive the tested files are
    Private mblnLangsLoaded As Boolean = False
    ''' <summary>
    ''' Parallel to mobjLang: the language code at index i belongs to the XML file at the same
    ''' index.
    ''' </summary>
    Private mstrLangCodes() As String
    ''' <summary>
    ''' Starts as a zero-length array (upper bound -1) until LangDynLoad resizes it.
    ''' </summary>
    Private mobjLang(-1) As CdatXML '--File created in every language
    Private mobjFtpWebGate As CdatFtpGate = Nothing
    ''' <summary>
    ''' Can point to the same object as mobjFtpWebGate when both FTP paths use the same host, so
    ''' closing one would affect the other.
    ''' </summary>
    Private mobjFtpDadGate As CdatFtpGate = Nothing
    ''' <summary>
    ''' Reset at the start of both the FTP and HTTP checks; only a failed FTP open sets it.
    ''' </summary>
    Private mblnFtpFailed As Boolean = False
    Private mblnLockErr As Boolean = False
    Private mobjSpecProt As New CDatTxtProtocol
    Private mblnSpecProt As Boolean = False
    ''Model-Communication elements - END

    Public Function LangDynLoad() As Boolean
        Dim i As Long

        ' Loads once per instance. A single language that fails to load aborts the whole load and
        ' leaves mblnLangsLoaded False, so the next call retries from scratch and rebuilds every
        ' entry.
        If mblnLangsLoaded Then
            LangDynLoad = True
        Else
            mstrLangCodes = RpTransfer.rpSettings.AppSettings.BasicCustomerGetAppLangList(True)
            ' ReDim makes mobjLang exactly as long as the code list, which keeps the two arrays
            ' index-aligned.
            ReDim mobjLang(UBound(mstrLangCodes)) '--Create files for every language in the Template-direcotries
            For i = 0 To UBound(mstrLangCodes)
                mobjLang(i) = New CdatXML
                If Not mobjLang(i).Load("work-wlang", "", "", 0, mstrLangCodes(i), False, False) Then
                    mblnLangsLoaded = False
                    Return False
                End If
            Next
            mblnLangsLoaded = True
            LangDynLoad = True
        End If

    End Function 'LangDynLoad

    ''' <summary>
    ''' Looks the code up by linear search, which is case-insensitive here; for example, with codes
    ''' {"en","de"}, "DE" resolves to index 1. The result is Nothing when loading fails or the code
    ''' is not in the list.
    ''' </summary>
    Public Function LangDynFile(ByVal strForCode As String) As CdatXML
        Dim i As Long = Nothing
        Dim lngPtr As Long

        i = -1
        LangDynFile = Nothing
        If Not mblnLangsLoaded Then
            If Not LangDynLoad() Then Exit Function
        End If
        For lngPtr = 0 To UBound(mstrLangCodes)
            If strForCode = mstrLangCodes(lngPtr) Then
                i = lngPtr
                Exit For
            End If
        Next
        If i < 0 Then Exit Function
        LangDynFile = mobjLang(i)
    End Function

    Public Function CheckServerLogin(Optional ByVal blnSendUpdateReq As Boolean = False,
                                     Optional ByVal strDadDir As String = "", Optional ByVal strWebDir As String = "", Optional ByVal strReleaseStatus As String = "",
                                     Optional ByVal blnByVersion As Boolean = False) As Boolean
        Dim blnOnLine As Boolean = Nothing
        Dim lngMasterNo As Long = Nothing
        Dim lngMasterVar As Long = Nothing

        blnOnLine = False
        mblnFtpFailed = False
        ' Every early Exit Function returns the default False.
        If RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvName = "" Then Exit Function
        If Not QuavarelClient.SrvPingAndSocketTest(2500) Then Exit Function
        If Not QuavarelClient.OnLine Then
            If Not QuavarelClient.LoginToServer(True) Then
                MsgBox(RpTransfer.rpLang("CReplicUtilities", 1, 1, 1, False, "", False))
                Exit Function
            End If
        End If

        ' With "should-be" the user gets Yes/No/Cancel and only Yes continues. With "must-be" the
        ' box is OK-only, so it can never return vbYes, and a newer available version always ends
        ' the login with False. For example, an available version 12 against a server version 10
        ' triggers the prompt.
        If strReleaseStatus = "should-be" Or strReleaseStatus = "must-be" Then
            lngMasterVar = QuavarelClient.GetMasterVers(True, False, False)
            ' With "must-be", an unknown or zero server version also blocks the login.
            If lngMasterVar <= 0 And strReleaseStatus = "must-be" Then Exit Function
            lngMasterNo = RpTransfer.rpUpdater.GetAvailableAreaVersionNo("server", False, "all")
            If lngMasterNo > lngMasterVar Then
                If vbYes <> MsgBox(RpTransfer.rpLang("CReplicUtilities", 1, 6, 1, False, "", False) & IIf(strReleaseStatus = "must-be", RpTransfer.rpLang("CReplicUtilities", 1, 6, 2, False, "", False), RpTransfer.rpLang("CReplicUtilities", 1, 6, 3, False, "", False)),
                                    IIf(strReleaseStatus = "must-be", vbOKOnly, vbYesNoCancel), RpTransfer.rpData.Caption) Then
                    Exit Function
                End If
            End If
        End If

        ' blnByVersion selects which online flag counts: the config flag when True, the
        ' app-settings flag when False.
        blnOnLine = (Not blnByVersion And RpTransfer.rpSettings.AppSettings.BasicServerFoldersIsOnLine) Or (blnByVersion And RpTransfer.rpSettings.ConfigVer.FoldersServerOnLine)
        If Not blnSendUpdateReq And blnOnLine Then
            ' AndAlso skips the HTTP check when the FTP check fails, so mstrError keeps the FTP
            ' error text.
            CheckServerLogin = CheckFtpServerLogin() AndAlso CheckHttpServerLogin()
            If Not CheckServerLogin Then Exit Function
        End If

        If blnOnLine Then
            If strWebDir <> "" Or strDadDir <> "" Then
                ' Uploads the given folders; only when the upload succeeds is the server version
                ' re-read.
                CheckServerLogin = QuavarelClient.SendFilesUpdate(strDadDir, strWebDir, True)
                If Not CheckServerLogin Then
                    MsgBox(RpTransfer.rpLang("CReplicUtilities", 1, 8, 1, False, "", False) & vbCrLf & vbCrLf & QuavarelClient.sError & vbCrLf & vbCrLf & RpTransfer.rpLang("CReplicUtilities", 1, 8, 2, False, "", False),
                        vbOKOnly, RpTransfer.rpData.Caption)
                    Exit Function
                Else
                    QuavarelClient.GetMasterVers(True, True, False)
                End If
            End If

            ' An update request is sent only when it was asked for and the config does not skip
            ' it.
            If blnSendUpdateReq And Not RpTransfer.rpSettings.ConfigVer.CreationSkipDadUpdate Then
                QuavarelClient.SendDadUpdate(True)
            End If
        End If
        ' Offline mode also reaches this point, so it counts as a successful check.
        CheckServerLogin = True

    End Function


    Public Function SendProposalWebDir() As Boolean
        ' Returns False without touching mstrError when no web folder is configured.
        If RpTransfer.rpSettings.AppSettings.BasicServerFoldersWebDirBln And RpTransfer.rpSettings.AppSettings.BasicServerFoldersWebDirVal <> "" Then
            SendProposalWebDir = QuavarelClient.SendFilesUpdate("", RpTransfer.rpSettings.AppSettings.BasicServerFoldersWebDirVal, True)
            mstrError = IIf(SendProposalWebDir, "", QuavarelClient.sError)
        Else
            SendProposalWebDir = False
        End If
    End Function

    Public Function CheckFtpServerLogin() As Boolean
        CheckFtpServerLogin = False
        mblnFtpFailed = False
        With RpTransfer.rpSettings.ConfigVer
            If .FoldersServerOnLine Then
                If Left(Trim(LCase(.FoldersServerWebRoot)), 4) = "ftp:" Then
                    If mobjFtpWebGate Is Nothing Then mobjFtpWebGate = New CdatFtpGate()

                    If Not mobjFtpWebGate.IsOpenedFor(.FoldersServerWebRoot, True, False, RpTransfer.rpSettings.AppSettings.BasicServerFoldersFtpUserName) Then
                        mstrError = mobjFtpWebGate.RpError.Description
                        mobjFtpWebGate.RpError.Number = 0
                        mblnFtpFailed = True
                        Exit Function
                    End If
                    ' When the gate reports a non-empty user name that differs from the stored
                    ' one, that name is written back to the app settings.
                    If mobjFtpWebGate.UserName <> "" And mobjFtpWebGate.UserName <> RpTransfer.rpSettings.AppSettings.BasicServerFoldersFtpUserName Then
                        RpTransfer.rpSettings.AppSettings.BasicServerFoldersFtpUserName = mobjFtpWebGate.UserName
                    End If
                End If

                ' The database path reuses the web gate when both hosts match. Otherwise it gets
                ' its own gate, which is opened here only when the web gate already knows its
                ' host.
                If Left(Trim(LCase(.FoldersServerDatabase)), 4) = "ftp:" Then
                    If mobjFtpWebGate Is Nothing Then
                        mobjFtpDadGate = New CdatFtpGate()
                    Else
                        If mobjFtpWebGate.HostDomain <> "" Then
                            If mobjFtpWebGate.HostDomain = GetHostFromFtpPath(.FoldersServerDatabase) Then
                                mobjFtpDadGate = mobjFtpWebGate
                            Else
                                If mobjFtpDadGate Is Nothing Then mobjFtpDadGate = New CdatFtpGate()

                                If Not mobjFtpDadGate.IsOpenedFor(.FoldersServerDatabase, True, False, RpTransfer.rpSettings.AppSettings.BasicServerFoldersFtpUserName) Then
                                    mstrError = mobjFtpDadGate.RpError.Description
                                    mobjFtpDadGate.RpError.Number = 0
                                    mblnFtpFailed = True
                                    Exit Function
                                End If
                            End If
                        Else
                            mobjFtpDadGate = New CdatFtpGate()
                        End If
                    End If
                End If
            Else
                ' In offline mode only the install-prepare folder is checked, and it uses the web
                ' gate.
                If (Left(Trim(LCase(.FoldersInstallPrepare)), 4) = "ftp:") Then
                    If mobjFtpWebGate Is Nothing Then mobjFtpWebGate = New CdatFtpGate()

                    If Not mobjFtpWebGate.IsOpenedFor(.FoldersInstallPrepare, True, False, RpTransfer.rpSettings.AppSettings.BasicServerFoldersFtpUserName) Then
                        mstrError = mobjFtpWebGate.RpError.Description
                        mobjFtpWebGate.RpError.Number = 0
                        mblnFtpFailed = True
                        Exit Function
                    End If

                    If mobjFtpWebGate.UserName <> "" And mobjFtpWebGate.UserName <> RpTransfer.rpSettings.AppSettings.BasicServerFoldersFtpUserName Then
                        RpTransfer.rpSettings.AppSettings.BasicServerFoldersFtpUserName = mobjFtpWebGate.UserName
                    End If
                End If
            End If
        End With
        CheckFtpServerLogin = True

    End Function

    ''' <summary>
    ''' Checks the HTTP paths in the same way as the FTP check. The client returned by GetHttpClient
    ''' is only tested for Nothing and is not kept. When no configured path is HTTP, the check
    ''' returns True.
    ''' </summary>
    Public Function CheckHttpServerLogin() As Boolean
        Dim objHttp As CDatClient = Nothing

        CheckHttpServerLogin = False
        mblnFtpFailed = False
        With RpTransfer.rpSettings.ConfigVer
            If .FoldersServerOnLine Then
                If IsItHttpPath(.FoldersServerWebRoot) Then
                    objHttp = GetHttpClient(.FoldersServerWebRoot, RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvCombAuth)
                    If objHttp Is Nothing Then
                        ' The error text is the localized message followed by the path that
                        ' failed.
                        mstrError = RpTransfer.rpLang("CReplicUtilities", 1, 7, 1, False, "", False) & RpTransfer.rpSettings.ConfigVer.FoldersServerWebRoot
                        Exit Function
                    End If
                End If

                If IsItHttpPath(.FoldersServerDatabase) Then
                    objHttp = GetHttpClient(.FoldersServerDatabase, RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvCombAuth)
                    If objHttp Is Nothing Then
                        mstrError = RpTransfer.rpLang("CReplicUtilities", 1, 7, 1, False, "", False) & RpTransfer.rpSettings.ConfigVer.FoldersServerDatabase
                        Exit Function
                    End If
                End If

            Else
                If IsItHttpPath(.FoldersInstallPrepare) Then
                    objHttp = GetHttpClient(.FoldersInstallPrepare, RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvCombAuth)
                    If objHttp Is Nothing Then
                        mstrError = RpTransfer.rpLang("CReplicUtilities", 1, 7, 1, False, "", False) & RpTransfer.rpSettings.ConfigVer.FoldersInstallPrepare
                        Exit Function
                    End If
                End If

            End If
        End With
        CheckHttpServerLogin = True

    End Function

    Public Function CheckAdminServerLogin() As Boolean
        ' Logs in only when the admin client is not already online.
        CheckAdminServerLogin = QuavarelAdmClient.OnLine
        If Not CheckAdminServerLogin Then CheckAdminServerLogin = QuavarelAdmClient.LoginToServer(False)
    End Function

    ''' <summary>
    ''' Sets the attribute on each node in the list; the value defaults to empty. Any exception ends
    ''' the loop silently, and the remaining nodes are left unchanged.
    ''' </summary>
    Public Sub SetAttributes(ByRef objOwnerElems As MSXML2.IXMLDOMNodeList, ByRef strAttName As String, Optional ByRef strAttValue As String = "")
        Dim objElem As MSXML2.IXMLDOMElement = Nothing
        Dim lngCt As Long = Nothing

        Try
            For lngCt = 0 To objOwnerElems.length - 1
                objElem = objOwnerElems(lngCt)
                objElem.setAttribute(strAttName, strAttValue)
            Next
        Catch ex As Exception
        End Try

    End Sub

    Public Sub RemoveAttributes(ByRef objOwnerElems As MSXML2.IXMLDOMNodeList, ByRef strAttName As String)
        Dim objElem As MSXML2.IXMLDOMElement = Nothing
        Dim lngCt As Long = Nothing

        Try
            For lngCt = 0 To objOwnerElems.length - 1
                objElem = objOwnerElems(lngCt)
                ' The attribute is removed only where it exists, so elements without it are
                ' skipped.
                If objElem.getAttributeNode(strAttName) IsNot Nothing Then objElem.removeAttribute(strAttName)
            Next
        Catch ex As Exception
        End Try

    End Sub


    Public Sub CheckOnlyForUpgrade(ByRef objDocElement As MSXML2.IXMLDOMElement)
        If ConvAttrToLng(objDocElement, "of-status") < 2 Then
            RemoveAttributes(objDocElement.selectNodes("//*[@only-for]"), "only-for")
            objDocElement.setAttribute("of-status", "2")
        End If
    End Sub

    Public Sub WaitFor(ByRef lngMiliseconds As Integer)
        Dim i As Integer

        ' Timer counts seconds since midnight, so multiplying by 1000 gives a millisecond target.
        ' The loop busy-waits and calls DoEvents so the UI keeps handling messages.
        i = CInt(DateAndTime.Timer * 1000) + lngMiliseconds
        Do While i > CInt(DateAndTime.Timer * 1000)
            Application.DoEvents()
        Loop
    End Sub

    Public Function RandomLng(ByVal lngFrom As Long, ByVal lngTo As Long) As Long
        ' Rnd returns a value in [0,1), which is scaled by the number of values in the inclusive
        ' range. For 5..7 there are 3 values: a draw of 0 gives 5 and a draw of 0.99 gives
        ' floor(2.97)+5 = 7.
        RandomLng = CLng(Math.Floor((lngTo - lngFrom + 1) * Rnd())) + lngFrom
    End Function

    Public Function MaxLng(ByRef lngA As Long, ByRef lngB As Long) As Long
        If lngA > lngB Then MaxLng = lngA Else MaxLng = lngB
    End Function
    Public Function AbsLng(ByRef lngNo As Long) As Long
        If lngNo < 0 Then AbsLng = lngNo * -1 Else AbsLng = lngNo
    End Function
    Public Function Max(ByRef intA As Short, ByRef intB As Short) As Short
        If intA > intB Then Max = intA Else Max = intB
    End Function
    Public Function Min(ByRef lngA As Integer, ByRef lngB As Integer) As Integer
        If lngA < lngB Then Min = lngA Else Min = lngB
    End Function

    Public Function ReplaceActualQName(ByRef strExpression As String, ByRef intPosIndex As Short, ByRef strByName As String,
                                       Optional ByRef strAddChars As String = "", Optional ByRef blnNotInsertAtEmpty As Boolean = False,
                                       Optional ByRef intCloseCharLen As Short = 0, Optional ByRef blnVarPoss As Boolean = False) As Boolean
        Dim strName As String = Nothing
        Dim intPos As Short = Nothing

        strByName = Trim(strByName)
        ' A blank replacement returns False and leaves the expression untouched.
        If strByName = "" Then Exit Function
        intPos = intPosIndex
        strName = GetActualQName(strExpression, intPos, False, True, blnVarPoss)
        If strName = "" And blnNotInsertAtEmpty Then Exit Function
        ' Steps back by the name's length, then searches for the first occurrence from there.
        ' InStr is 1-based, so its hit is turned into a 0-based offset. Suppose intPos comes back
        ' as 5 for "a+foo" with the name "foo": 5-3 = 2, InStr gives 3, and the offset becomes 2.
        intPosIndex = intPos - Len(strName)
        If intPosIndex < 0 Then intPosIndex = 0
        If strName <> "" Then
            intPosIndex = InStr(IIf(intPosIndex = 0, 1, intPosIndex), strExpression, strName, CompareMethod.Text)
            If intPosIndex > 0 Then intPosIndex = intPosIndex - 1
        End If
        ' Splices the new name and extra characters in place of the old name. When no name was
        ' found and the offset is 0, Max(...,1) makes Mid return the whole string, so the new text
        ' is prepended. Continuing the example, "bar" gives "a+bar" and the index advances to 5
        ' plus intCloseCharLen.
        strExpression = Left(strExpression, intPosIndex) & strByName & strAddChars & Mid(strExpression, RpTransfer.rpU.Max(intPosIndex + Len(strName) + 1, 1))
        intPosIndex = intPosIndex + Len(strByName) + Len(strAddChars) + intCloseCharLen
        ReplaceActualQName = True

    End Function

    Public Function ConvertAbsRefsInExpress(ByRef strExpress As String, ByRef strMatchRef As String) As String
        Dim lstrParts() As String = Nothing
        Dim lintPtr As Short = Nothing

        ConvertAbsRefsInExpress = ""
        ' Expects a "~"-separated expression that starts with "~" and a match reference that
        ' starts with "/"; otherwise the result is "".
        If strExpress = "" Or strMatchRef = "" Then Exit Function
        If Left(strMatchRef, 1) <> "/" Then Exit Function
        If Left(strExpress, 1) <> "~" Then Exit Function
        lstrParts = SplitVB6(strExpress, "~")
        ' Element 0 is the empty text before the leading "~" and is skipped. Each part starting
        ' with "a" becomes "r", then its second character, then a relative reference. For example,
        ' "~ax/root/b" with the match "/root/a" becomes "~rx../b".
        For lintPtr = 1 To UBound(lstrParts)
            If Left(lstrParts(lintPtr), 1) = "a" Then
                lstrParts(lintPtr) = "r" & Mid(lstrParts(lintPtr), 2, 1) & GetRelRefBetweenGnrl(strMatchRef, Mid(lstrParts(lintPtr), 3))
            End If
        Next
        ConvertAbsRefsInExpress = Join(lstrParts, "~")
    End Function

    Public Function MarkingOnlyFor(ByRef objOnElement As MSXML2.IXMLDOMElement, Optional ByVal blnUnmark As Boolean = False) As Boolean
        Dim lstrOnly As String = Nothing
        Dim lstrVers As String = Nothing
        Dim llngPos As Long = Nothing

        lstrOnly = GetAttribute(objOnElement, "only-for")
        ' A value starting with "(ver" is cleared before marking.
        If Left(lstrOnly, 4) = "(ver" Then
            lstrOnly = ""
            objOnElement.setAttribute("only-for", "")
        End If
        ' Markers are the instance type in parentheses, appended to or cut out of the attribute.
        ' The function returns True only when the attribute actually changed; otherwise it returns
        ' the default False.
        lstrVers = "(" & RpTransfer.rpSettings.AppSettings.BasicCustomerInstanceType & ")"
        llngPos = InStr(lstrOnly, lstrVers, CompareMethod.Text)
        If llngPos > 0 And blnUnmark Then
            objOnElement.setAttribute("only-for", lstrOnly.Substring(0, CInt(llngPos - 1)) & RpTransfer.rpU.SubstrAfter(lstrOnly, lstrVers))
            MarkingOnlyFor = True
        ElseIf llngPos <= 0 And Not blnUnmark Then
            objOnElement.setAttribute("only-for", lstrOnly & lstrVers)
            MarkingOnlyFor = True
        End If
    End Function

    Public Function GetRelRefBetweenGnrl(ByRef strFromAbsRef As String, ByRef strToAbsRef As String) As String
        Dim lstrFromParts As String()
        Dim lstrToParts As String()
        Dim lintMaxParts As Short = Nothing
        Dim lstrJoinType As String = Nothing
        Dim lintCount As Short = Nothing
        Dim lintPtr As Short = Nothing
        Dim lblnColapsing As Short = Nothing
        Dim lstrFromThis As String = Nothing
        Dim lstrToThis As String = Nothing

        lstrJoinType = ""
        GetRelRefBetweenGnrl = ""

        ' Both references are absolute, so element 0 of each split is the empty text before the
        ' first "/" and comparison starts at index 1.
        lstrFromParts = Split(strFromAbsRef, "/")
        lstrToParts = Split(strToAbsRef, "/")
        lintMaxParts = UBound(lstrFromParts)
        If UBound(lstrToParts) > UBound(lstrFromParts) Then lintMaxParts = UBound(lstrToParts)
        lblnColapsing = 1

        For lintCount = 1 To lintMaxParts
            lstrFromThis = ""
            lstrToThis = ""
            ' Resume Next lets the shorter path read as "" past its end, so the first extra
            ' component counts as a difference.
            On Error Resume Next
            lstrFromThis = lstrFromParts(lintCount)
            lstrToThis = lstrToParts(lintCount)
            On Error GoTo 0
            ' At the first differing component, one ".." is emitted per remaining "from"
            ' component, followed by the remaining "to" components. For example, "/root/a" to
            ' "/root/b" gives "../b".
            If lstrFromThis <> lstrToThis Then
                For lintPtr = lblnColapsing To UBound(lstrFromParts)
                    GetRelRefBetweenGnrl = GetRelRefBetweenGnrl & lstrJoinType & ".."
                    lstrJoinType = "/"
                Next
                For lintPtr = lblnColapsing To UBound(lstrToParts)
                    GetRelRefBetweenGnrl = GetRelRefBetweenGnrl & lstrJoinType & lstrToParts(lintPtr)
                    lstrJoinType = "/"
                Next
                Exit For
            End If

            lblnColapsing = lblnColapsing + 1
        Next

        ' Identical references give ".". A pure descent such as "/r" to "/r/x" produces "x", which
        ' is prefixed to "./x".
        If GetRelRefBetweenGnrl = "" Then
            GetRelRefBetweenGnrl = "."
        Else
            If Left(GetRelRefBetweenGnrl, 1) <> "." Then
                If Left(GetRelRefBetweenGnrl, 1) <> "/" Then GetRelRefBetweenGnrl = "/" & GetRelRefBetweenGnrl
                GetRelRefBetweenGnrl = "." & GetRelRefBetweenGnrl
            End If
        End If

    End Function

    Public Function JoinRelRefToAbs(ByRef strAbsRef As String, ByRef strRelRef As String) As String
        Dim lstrAbsParts() As String = Nothing
        Dim lstrRelParts() As String = Nothing
        Dim lstrThis As String = Nothing
        Dim lblnColapsing As Short = Nothing
        Dim llngAbsPtr As Long = Nothing

        JoinRelRefToAbs = ""
        lstrAbsParts = Split(strAbsRef, "/")
        lstrRelParts = Split(strRelRef, "/")
        ' The pointer starts on the last absolute component. "." is ignored, ".." steps back one
        ' level, and any other name is written into the next slot, growing the array when needed.
        llngAbsPtr = UBound(lstrAbsParts)
        For lblnColapsing = 0 To UBound(lstrRelParts)
            lstrThis = lstrRelParts(lblnColapsing)
            If lstrThis = "." Then
            ElseIf lstrThis = ".." Then
                llngAbsPtr = llngAbsPtr - 1
                ' Climbing above the root returns "". Landing exactly on the root also yields "",
                ' because the output loop starts at 1.
                If llngAbsPtr < 0 Then Exit Function
            Else
                llngAbsPtr = llngAbsPtr + 1
                If llngAbsPtr > UBound(lstrAbsParts) Then ReDim Preserve lstrAbsParts(llngAbsPtr)
                lstrAbsParts(llngAbsPtr) = lstrRelParts(lblnColapsing)
            End If
        Next
        ' Only components up to the pointer are joined, so stale entries past it are dropped. For
        ' example, "/root/a" with "../b" gives "/root/b", the inverse of GetRelRefBetweenGnrl.
        For lblnColapsing = 1 To llngAbsPtr
            JoinRelRefToAbs = JoinRelRefToAbs & "/" & lstrAbsParts(lblnColapsing)
        Next
    End Function

    Public Function JoinSub(ByRef strArray() As String, ByVal lngJoinFrom As Long, ByVal lngJoinTo As Long, Optional ByRef strDelimiter As String = " ") As String
        Dim lstrNew() As String = Nothing
        Dim llngPtr As Long = Nothing

        JoinSub = ""
        ' The range is inclusive and clipped at the array's upper bound. For example,
        ' {"a","b","c"} from 1 to 5 gives "b c". An empty range or a start past the end gives "".
        If lngJoinFrom > lngJoinTo Then Exit Function
        If UBound(strArray) < lngJoinFrom Then Exit Function
        If UBound(strArray) < lngJoinTo Then lngJoinTo = UBound(strArray)
        ReDim lstrNew(CInt(lngJoinTo - lngJoinFrom))
        For llngPtr = lngJoinFrom To lngJoinTo
            lstrNew(CInt(llngPtr - lngJoinFrom)) = strArray(llngPtr)
        Next
        JoinSub = Join(lstrNew, strDelimiter)

    End Function

    Public Function SplitVB6(ByRef strValue As String, ByVal strBy As String) As String()
        Dim lstrEmpty() As String = Nothing
        ReDim lstrEmpty(-1)
        ' Empty input yields a zero-length array with upper bound -1, so loops up to UBound run
        ' zero times. Split alone would return one empty element here.
        If strValue = "" Then Return lstrEmpty

        Return Split(strValue, strBy)

    End Function

    Public Function GetElemRefGnrl(ByRef objElm As MSXML2.IXMLDOMElement) As String
        Dim objChilds As MSXML2.IXMLDOMNodeList = Nothing
        Dim objNext As MSXML2.IXMLDOMElement = Nothing

        GetElemRefGnrl = ""
        If objElm Is Nothing Then Exit Function
        ' The ancestor-or-self node set comes in document order, so the reference reads root
        ' first, as in "/root/group/item". It carries no positions, so same-named siblings share
        ' one reference.
        objChilds = objElm.selectNodes("ancestor-or-self::*")
        GetElemRefGnrl = ""
        For Each objNext In objChilds
            GetElemRefGnrl = GetElemRefGnrl & "/" & objNext.nodeName
        Next

    End Function


End Class
