' The application-server stand-in's answers to the request elements (see Program.vb): user,
' versions, settings, files, actions and the files update; the database requests go to Database.vb.
Imports System.Text

Module Answers

    Private Const NS_SOAP As String = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Const NS_ACTIONS As String = "http://www.alvaro.com/actions/inner"

    ''' The answer to one request element of the user objUser.
    Friend Function Answer(ByVal objReq As XmlElement, ByVal objUser As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        Select Case objReq.LocalName
            Case "get-user" : Return UserDetails(objReq, objUser, objOut)
            Case "get-versions" : Return Versions(objReq, objOut)
            Case "get-settings" : Return GetSettings(objReq, objUser, objOut)
            Case "save-settings" : Return SaveSettings(objReq, objUser, objOut)
            Case "load-files" : Return LoadFiles(objReq, objOut)
            Case "save-file" : Return SaveFile(objReq, objReq, objOut)
            Case "save-files" : Return SaveFiles(objReq, objOut)
            Case "do-action" : Return DoAction(objReq, objOut)
            Case "action" : Return Action(objReq, objOut)
            Case "update-files" : Return UpdateFiles(objReq, objOut)
        End Select
        Answer = Database.Answer(objReq, objOut)
        If Answer Is Nothing Then Throw New ServerError(404, "The stand-in server does not know the request '" & objReq.Name & "'.")
    End Function

    ' ---- user and versions

    ''' user-details: the user's attributes from the users file but the password and the
    ''' integrated mark; get-user with an id answers that user.
    Private Function UserDetails(ByVal objReq As XmlElement, ByVal objUser As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        If objReq.GetAttribute("id") <> "" Then objUser = Users.ById(objReq.GetAttribute("id"))
        If objUser Is Nothing Then Throw New ServerError(404, "There is no user " & objReq.GetAttribute("id") & ".")
        UserDetails = objOut.CreateElement("user-details")
        UserDetails.SetAttribute("type", "ok")
        For Each objAtt As XmlAttribute In objUser.Attributes
            If objAtt.Name <> "password" And objAtt.Name <> "integrated" Then UserDetails.SetAttribute(objAtt.Name, objAtt.Value)
        Next
    End Function

    ''' get-versions: the master and build versions of versions.xml; refresh='true' raises the
    ''' master version, as the server does when it takes up changed data.
    Private Function Versions(ByVal objReq As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        Dim strFile As String = Path.Combine(Program.mstrData, "versions.xml")
        Dim objDoc As New XmlDocument
        If File.Exists(strFile) Then objDoc.Load(strFile) Else objDoc.LoadXml("<versions master='816080' build='1'/>")
        If objReq.GetAttribute("refresh") = "true" Then
            objDoc.DocumentElement.SetAttribute("master", CStr(CLng(objDoc.DocumentElement.GetAttribute("master")) + 1))
            objDoc.Save(strFile)
        End If
        Versions = objOut.CreateElement("get-versions")
        Versions.SetAttribute("master", objDoc.DocumentElement.GetAttribute("master"))
        Versions.SetAttribute("build", objDoc.DocumentElement.GetAttribute("build"))
    End Function

    ' ---- settings: settings/<type>.t-<tb-id>.u-<user>.xml holds the element saved; a .lock file
    ' beside it the id of the user that locked it

    Private Function SettingsFile(ByVal objReq As XmlElement) As String
        Dim strName As String = objReq.GetAttribute("type") & ".t-" & objReq.GetAttribute("tb-id") & ".u-" & objReq.GetAttribute("user")
        If objReq.GetAttribute("type") = "" Or strName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Or strName.Contains("/") Then
            Throw New ServerError(400, "Settings need a type, and a type, tb-id and user fit for a file name.")
        End If
        Return Path.Combine(Program.mstrData, "settings", strName & ".xml")
    End Function

    ''' The lock of a settings file held by another user than objUser: that user's id, else "".
    Private Function OtherLocker(ByVal strFile As String, ByVal objUser As XmlElement) As String
        If Not File.Exists(strFile & ".lock") Then Return ""
        Dim strId As String = File.ReadAllText(strFile & ".lock").Trim()
        Return If(strId = objUser.GetAttribute("id"), "", strId)
    End Function

    Private Sub SetLock(ByVal strFile As String, ByVal objReq As XmlElement, ByVal objUser As XmlElement)
        If objReq.GetAttribute("lock") = "true" Then
            File.WriteAllText(strFile & ".lock", objUser.GetAttribute("id"))
        ElseIf File.Exists(strFile & ".lock") Then
            File.Delete(strFile & ".lock")
        End If
    End Sub

    ''' get-settings: the element kept for the type, tb-id and user; lock='true' locks it for the
    ''' caller. One locked by another user fails (status 'fail' also on the response), and one not
    ''' kept answers type 'error'.
    Private Function GetSettings(ByVal objReq As XmlElement, ByVal objUser As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        Dim strFile As String = SettingsFile(objReq)
        Dim strLocker As String = OtherLocker(strFile, objUser)
        If objReq.GetAttribute("lock") = "true" And strLocker <> "" Then
            objOut.DocumentElement.SetAttribute("status", "fail")
            GetSettings = Result(objReq, objOut, "type", "error", "The settings are locked by user " & strLocker & ".")
            GetSettings.SetAttribute("status", "fail")
            Return GetSettings
        End If
        If Not File.Exists(strFile) Then Return Result(objReq, objOut, "type", "error", "No settings are kept for this type, tb-id and user.")
        If objReq.GetAttribute("lock") = "true" Then SetLock(strFile, objReq, objUser)
        Dim objDoc As New XmlDocument
        objDoc.Load(strFile)
        Return objOut.ImportNode(objDoc.DocumentElement, True)
    End Function

    ''' save-settings: keeps its element (or deletes the settings with delete='true'); the lock
    ''' stays only with lock='true'. Settings locked by another user are not saved.
    Private Function SaveSettings(ByVal objReq As XmlElement, ByVal objUser As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        Dim strFile As String = SettingsFile(objReq)
        Dim strLocker As String = OtherLocker(strFile, objUser)
        Dim objContent As XmlElement = objReq.SelectSingleNode("*")
        If strLocker <> "" Then
            objOut.DocumentElement.SetAttribute("status", "fail")
            Return Result(objReq, objOut, "type", "error", "The settings are locked by user " & strLocker & ".")
        End If
        If objReq.GetAttribute("delete") = "true" Then
            If File.Exists(strFile) Then File.Delete(strFile)
        ElseIf objContent Is Nothing Then
            Return Result(objReq, objOut, "type", "error", "The save-settings holds no settings element.")
        Else
            Dim objDoc As New XmlDocument
            objDoc.AppendChild(objDoc.ImportNode(objContent, True))
            objDoc.Save(strFile)
        End If
        SetLock(strFile, objReq, objUser)
        Return Result(objReq, objOut, "type", "ok", "")
    End Function

    ''' An answer element named as the request, with its tb-id, user, name and path, one status attribute
    ''' and a detail (also as descr, which some callers read).
    Private Function Result(ByVal objReq As XmlElement, ByVal objOut As XmlDocument, ByVal strAtt As String, ByVal strValue As String, ByVal strDetail As String) As XmlElement
        Result = objOut.CreateElement(objReq.LocalName)
        For Each strName As String In {"tb-id", "user", "name", "path"}
            If objReq.HasAttribute(strName) Then Result.SetAttribute(strName, objReq.GetAttribute(strName))
        Next
        Result.SetAttribute(strAtt, strValue)
        If strDetail <> "" Then
            Result.SetAttribute("detail", strDetail)
            Result.SetAttribute("descr", strDetail)
        End If
    End Function

    ' ---- files of the site folder

    ''' load-files: the files of the site folder's path that fit the mask (recurse='true' also in
    ''' its subfolders); each file answers with name and folder path, its content as the XML root
    ''' element (file-type xml), base64 text (base64) or plain text.
    Private Function LoadFiles(ByVal objReq As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        Dim strFolder As String = Program.SitePath(objReq.GetAttribute("path"))
        Dim strMask As String = If(objReq.GetAttribute("mask") = "", "*", objReq.GetAttribute("mask"))
        If Not Directory.Exists(strFolder) Then Return Result(objReq, objOut, "type", "error", "There is no folder '" & objReq.GetAttribute("path") & "'.")
        LoadFiles = Result(objReq, objOut, "type", "ok", "")
        LoadFiles.SetAttribute("mask", strMask)
        For Each strFile As String In Directory.GetFiles(strFolder, strMask, If(objReq.GetAttribute("recurse") = "true", SearchOption.AllDirectories, SearchOption.TopDirectoryOnly))
            Dim objFile As XmlElement = LoadFiles.AppendChild(objOut.CreateElement("file"))
            objFile.SetAttribute("name", Path.GetFileName(strFile))
            objFile.SetAttribute("path", Path.GetDirectoryName(strFile).Substring(Program.mstrSite.Length).TrimStart("/"c))
            Select Case objReq.GetAttribute("file-type")
                Case "xml"
                    Dim objDoc As New XmlDocument
                    objDoc.Load(strFile)
                    objFile.AppendChild(objOut.ImportNode(objDoc.DocumentElement, True))
                Case "base64"
                    objFile.InnerText = Convert.ToBase64String(File.ReadAllBytes(strFile))
                Case Else
                    objFile.InnerText = File.ReadAllText(strFile)
            End Select
        Next
    End Function

    ''' save-file (also a file of save-files, whose attributes objDefaults gives): writes its
    ''' content into the site folder's path under its name: the content-prefix and the child element
    ''' (file-type xml), the decoded text (base64) or the text (UTF-8). attach='true' puts it into a
    ''' new folder under files/; the answer's path is the saved file's path in the site folder.
    Private Function SaveFile(ByVal objReq As XmlElement, ByVal objDefaults As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        Dim strName As String = objReq.GetAttribute("name")
        Dim strFolder As String = If(objReq.HasAttribute("path"), objReq.GetAttribute("path"), objDefaults.GetAttribute("path"))
        Dim strType As String = If(objReq.HasAttribute("file-type"), objReq.GetAttribute("file-type"), objDefaults.GetAttribute("file-type"))
        Dim strPrefix As String = If(objReq.HasAttribute("content-prefix"), objReq.GetAttribute("content-prefix"), objDefaults.GetAttribute("content-prefix"))
        Dim strAttach As String = If(objReq.HasAttribute("attach"), objReq.GetAttribute("attach"), objDefaults.GetAttribute("attach"))
        If strName = "" Or strName.Contains("/") Or strName.Contains("\") Then Return Result(objReq, objOut, "type", "error", "A file to save needs a plain name.")
        If strAttach = "true" Then strFolder = "files/" & Guid.NewGuid().ToString("N")
        Dim strFile As String = Program.SitePath(strFolder & "/" & strName)
        Directory.CreateDirectory(Path.GetDirectoryName(strFile))
        Select Case strType
            Case "xml"
                Dim objContent As XmlElement = objReq.SelectSingleNode("*")
                File.WriteAllText(strFile, strPrefix & If(objContent Is Nothing, objReq.InnerText, objContent.OuterXml), New UTF8Encoding(False))
            Case "base64"
                File.WriteAllBytes(strFile, Convert.FromBase64String(objReq.InnerText))
            Case Else
                File.WriteAllText(strFile, strPrefix & objReq.InnerText, New UTF8Encoding(False))
        End Select
        SaveFile = Result(objReq, objOut, "type", "ok", "")
        SaveFile.SetAttribute("path", strFile.Substring(Program.mstrSite.Length + 1))
    End Function

    ''' save-files: each file child saved as a save-file with the save-files' attributes as its
    ''' defaults; count is the number saved.
    Private Function SaveFiles(ByVal objReq As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        Dim intCount As Integer = 0
        SaveFiles = Result(objReq, objOut, "type", "ok", "")
        For Each objFile As XmlElement In objReq.SelectNodes("file")
            Dim objDone As XmlElement
            Try
                objDone = SaveFile(objFile, objReq, objOut)
            Catch ex As Exception
                objDone = Result(objFile, objOut, "type", "error", ex.Message)
            End Try
            SaveFiles.AppendChild(objDone)
            If objDone.GetAttribute("type") = "ok" Then intCount += 1 Else SaveFiles.SetAttribute("type", "error")
        Next
        SaveFiles.SetAttribute("count", CStr(intCount))
    End Function

    ''' update-files: takes up the files that an install put into web-dir and dad-dir: those of
    ''' web-dir into the site folder, those of dad-dir into the database folder, unless the folder is
    ''' that folder already. A folder is a path of this machine (backslashes allowed) or one relative
    ''' to the data folder; a missing one answers status 'error'.
    Private Function UpdateFiles(ByVal objReq As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        UpdateFiles = objOut.CreateElement("update-files")
        UpdateFiles.SetAttribute("status", "ok")
        For Each strKind As String In {"web", "dad"}
            Dim strDir As String = objReq.GetAttribute(strKind & "-dir").Replace("\"c, "/"c)
            If strDir = "" Then Continue For
            If Not strDir.StartsWith("/") Then strDir = Path.Combine(Program.mstrData, strDir)
            strDir = Path.GetFullPath(strDir).TrimEnd("/"c)
            If Not Directory.Exists(strDir) Then
                UpdateFiles.SetAttribute("status", "error")
                UpdateFiles.SetAttribute("detail", "There is no folder '" & objReq.GetAttribute(strKind & "-dir") & "' to take up.")
                Return UpdateFiles
            End If
            Dim strTarget As String = If(strKind = "web", Program.mstrSite, Path.Combine(Program.mstrData, "database"))
            Dim intCount As Integer = 0
            For Each strFile As String In Directory.GetFiles(strDir, "*", SearchOption.AllDirectories)
                If strDir <> strTarget Then
                    Dim strTo As String = strTarget & strFile.Substring(strDir.Length)
                    Directory.CreateDirectory(Path.GetDirectoryName(strTo))
                    File.Copy(strFile, strTo, True)
                End If
                intCount += 1
            Next
            UpdateFiles.SetAttribute(strKind & "-files", CStr(intCount))
        Next
    End Function

    ' ---- actions: actions/<name>.sql holds one SQL select, run on the database with the params

    ''' The rows of the action named strName, run with the params under objRun (param[@name @value]).
    Private Function RunAction(ByVal strName As String, ByVal objRun As XmlElement) As List(Of Dictionary(Of String, String))
        If strName = "" Or strName.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Throw New ServerError(400, "An action needs a name.")
        Dim strFile As String = Path.Combine(Program.mstrData, "actions", strName & ".sql")
        If Not File.Exists(strFile) Then Throw New ServerError(404, "The stand-in server holds no action '" & strName & "'.")
        Dim objParams As New Dictionary(Of String, String)
        If objRun IsNot Nothing Then
            For Each objParam As XmlElement In objRun.SelectNodes("*[local-name()='params']/*[local-name()='param']")
                objParams(objParam.GetAttribute("name")) = objParam.GetAttribute("value")
            Next
        End If
        Return Database.RunSelect(File.ReadAllText(strFile), objParams)
    End Function

    Private Function RunActionElm(ByVal objReq As XmlElement) As XmlElement
        Return objReq.SelectSingleNode(".//*[local-name()='run-action']")
    End Function

    ''' do-action: runs the action; status 'ok' with the number of rows.
    Private Function DoAction(ByVal objReq As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        Dim objRows As List(Of Dictionary(Of String, String)) = RunAction(objReq.GetAttribute("name"), RunActionElm(objReq))
        DoAction = Result(objReq, objOut, "status", "ok", "")
        DoAction.SetAttribute("rows", CStr(objRows.Count))
    End Function

    ''' action: type 'ok' around the SOAP response envelope of the run-action it holds.
    Private Function Action(ByVal objReq As XmlElement, ByVal objOut As XmlDocument) As XmlElement
        Action = Result(objReq, objOut, "type", "ok", "")
        Action.SetAttribute("call-type", objReq.GetAttribute("call-type"))
        Action.AppendChild(ActionEnvelope(objReq, objReq.GetAttribute("name"), objOut))
    End Function

    ''' The response envelope of the run-action under objReq (named by it, else strName):
    ''' Envelope/Body/action-response[@name @status]/sorted-table[@output-names]/rows/row, one row per
    ''' result row with the column aliases as attributes.
    Friend Function ActionEnvelope(ByVal objReq As XmlElement, ByVal strName As String, ByVal objOut As XmlDocument) As XmlElement
        Dim objRun As XmlElement = RunActionElm(objReq)
        If objRun IsNot Nothing AndAlso objRun.GetAttribute("name") <> "" Then strName = objRun.GetAttribute("name")
        Dim objRows As List(Of Dictionary(Of String, String)) = RunAction(strName, objRun)
        ActionEnvelope = objOut.CreateElement("env", "Envelope", NS_SOAP)
        Dim objResp As XmlElement = ActionEnvelope.AppendChild(objOut.CreateElement("env", "Body", NS_SOAP)).AppendChild(objOut.CreateElement("act", "action-response", NS_ACTIONS))
        objResp.SetAttribute("name", strName)
        objResp.SetAttribute("status", "ok")
        Dim objTable As XmlElement = objResp.AppendChild(objOut.CreateElement("act", "sorted-table", NS_ACTIONS))
        objTable.SetAttribute("output-names", If(objRows.Count = 0, "", String.Join(",", objRows(0).Keys)))
        Dim objRowsElm As XmlElement = objTable.AppendChild(objOut.CreateElement("act", "rows", NS_ACTIONS))
        For Each objRow As Dictionary(Of String, String) In objRows
            Dim objRowElm As XmlElement = objRowsElm.AppendChild(objOut.CreateElement("act", "row", NS_ACTIONS))
            For Each objCol As KeyValuePair(Of String, String) In objRow
                objRowElm.SetAttribute(objCol.Key, objCol.Value)
            Next
        Next
    End Function

End Module
