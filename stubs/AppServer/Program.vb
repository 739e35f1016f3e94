' Stand-in for the application server that sellaVan's CDatClient talks to (the server that is not
' to be had here). It answers the client's XML requests, POSTed to <address>/solve (/solve.asp for
' server type 1, /soap/<gate> for a SOAP gate), from what it holds in its data folder, and serves
' that folder's site files by plain HTTP GET. Start: mono AppServer.exe <port> <data folder>.
' Data folder: users.xml (users and rights), versions.xml (server versions), site/ (site files,
' web-root of an install), database/ (an install's database target), settings/ (kept settings),
' actions/<name>.sql (one SQL select per action). The database part is in Database.vb.
Imports System.Net
Imports System.Text

Module Program

    Friend mstrData As String
    Friend mstrSite As String

    ' open sessions: id -> user id, and the time each was last used
    Private mobjSessions As New Dictionary(Of String, String)
    Private mobjSessionTimes As New Dictionary(Of String, Date)
    Private Const SESSION_IDLE_MINUTES As Integer = 30

    Function Main(ByVal args() As String) As Integer
        If args.Length <> 2 OrElse Not IsNumeric(args(0)) Then
            Console.Error.WriteLine("usage: mono AppServer.exe <port> <data folder>")
            Return 2
        End If
        mstrData = Path.GetFullPath(args(1)).TrimEnd("/"c)
        mstrSite = Path.Combine(mstrData, "site")
        For Each strSub As String In {"site", "database", "settings", "actions"}
            Directory.CreateDirectory(Path.Combine(mstrData, strSub))
        Next
        Database.Init(mstrData)

        Dim objListener As New HttpListener
        objListener.Prefixes.Add("http://*:" & args(0) & "/")
        objListener.Start()
        Console.WriteLine("application-server stand-in: port " & args(0) & ", data folder " & mstrData)
        Do
            Dim ctx As HttpListenerContext = objListener.GetContext()
            Try
                Serve(ctx)
            Catch ex As Exception
                Console.Error.WriteLine(ex.ToString())
                Try
                    ctx.Response.StatusCode = HttpStatusCode.InternalServerError
                Catch
                End Try
            End Try
            Try
                ctx.Response.Close()
            Catch
            End Try
        Loop
    End Function

    Private Sub Serve(ByVal ctx As HttpListenerContext)
        Dim strPath As String = ctx.Request.Url.AbsolutePath
        Console.WriteLine(ctx.Request.HttpMethod & " " & ctx.Request.RawUrl)
        If ctx.Request.HttpMethod = "GET" Then
            ServeSiteFile(ctx, Uri.UnescapeDataString(strPath))
            Return
        End If
        If ctx.Request.HttpMethod <> "POST" Then
            ctx.Response.StatusCode = HttpStatusCode.MethodNotAllowed
            Return
        End If
        Dim strBody As String
        Using objReader As New StreamReader(ctx.Request.InputStream, Encoding.UTF8)
            strBody = objReader.ReadToEnd()
        End Using
        If strPath.EndsWith("/solve") Or strPath.EndsWith("/solve.asp") Then
            Solve(ctx, strBody, strPath.EndsWith(".asp"))
        ElseIf strPath.Contains("/soap/") Then
            SoapGate(ctx, strBody, strPath.Substring(strPath.IndexOf("/soap/") + 6))
        ElseIf strBody.Trim() = "" Then
            LoginPage(ctx)
        Else
            ctx.Response.StatusCode = HttpStatusCode.NotFound
        End If
    End Sub

    ' ---- transport

    ''' An XML request: its root (request or basic-auth) holds one or more request elements; each
    ''' gets its answer in the same order under response.
    Private Sub Solve(ByVal ctx As HttpListenerContext, ByVal strBody As String, ByVal blnAsp As Boolean)
        Dim objReq As New XmlDocument
        Dim objOut As New XmlDocument
        Dim objResp As XmlElement = objOut.AppendChild(objOut.CreateElement("response"))
        Dim objUser As XmlElement = Nothing
        Try
            objReq.LoadXml(strBody)
        Catch ex As XmlException
            objResp.AppendChild(ErrorElm(objOut, 400, "The request is not XML: " & ex.Message))
            SendXml(ctx, objOut)
            Return
        End Try
        Dim objRoot As XmlElement = objReq.DocumentElement

        If blnAsp Then
            ' solve.asp (server type 1) has no sessions: each request is authenticated over HTTP
            objUser = HttpUser(ctx)
            If objUser Is Nothing Then
                Challenge(ctx)
                Return
            End If
        ElseIf objRoot.SelectSingleNode("login") IsNot Nothing Then
            Login(ctx, objRoot, objResp)
            Return
        Else
            objUser = SessionUser(objRoot, objResp)
            If objUser Is Nothing Then
                SendXml(ctx, objOut)
                Return
            End If
        End If

        For Each objElm As XmlElement In objRoot.SelectNodes("*")
            Try
                objResp.AppendChild(Answers.Answer(objElm, objUser, objOut))
            Catch ex As ServerError
                objResp.AppendChild(ErrorElm(objOut, ex.Number, ex.Message))
            Catch ex As Exception
                objResp.AppendChild(ErrorElm(objOut, 500, ex.Message))
            End Try
        Next
        If blnAsp Then objResp.SetAttribute("type", If(objResp.SelectSingleNode("error") Is Nothing, "ok", "error"))
        SendXml(ctx, objOut)
    End Sub

    ''' The login: type 3 names the user by @nme @psw on the envelope, the others over HTTP (basic
    ''' credentials, else the integrated user). A good login opens a session.
    Private Sub Login(ByVal ctx As HttpListenerContext, ByVal objRoot As XmlElement, ByVal objResp As XmlElement)
        Dim objUser As XmlElement
        If objRoot.HasAttribute("nme") Then
            objUser = Users.Find(objRoot.GetAttribute("nme"), objRoot.GetAttribute("psw"))
        Else
            objUser = HttpUser(ctx)
            If objUser Is Nothing Then
                Challenge(ctx)
                Return
            End If
        End If
        If objUser Is Nothing Then
            objResp.AppendChild(ErrorElm(objResp.OwnerDocument, 401, "The user name or password is not right."))
        Else
            Dim strSession As String = Guid.NewGuid().ToString("N")
            SyncLock mobjSessions
                mobjSessions(strSession) = objUser.GetAttribute("id")
                mobjSessionTimes(strSession) = Now
            End SyncLock
            Dim objLogin As XmlElement = objResp.AppendChild(objResp.OwnerDocument.CreateElement("login"))
            objLogin.SetAttribute("type", "ok")
            objLogin.SetAttribute("session", strSession)
        End If
        SendXml(ctx, objResp.OwnerDocument)
    End Sub

    ''' The user of a request after the login: by its session; with no session by @usr @psw (type
    ''' 3). With neither the root answers session='unspecified', with an unknown or expired session
    ''' session='terminated', and the client logs in again.
    Private Function SessionUser(ByVal objRoot As XmlElement, ByVal objResp As XmlElement) As XmlElement
        Dim strSession As String = objRoot.GetAttribute("session")
        Dim strId As String = Nothing
        If strSession = "" Then
            If objRoot.HasAttribute("usr") Then
                SessionUser = Users.Find(objRoot.GetAttribute("usr"), objRoot.GetAttribute("psw"))
                If SessionUser Is Nothing Then objResp.AppendChild(ErrorElm(objResp.OwnerDocument, 401, "The user name or password is not right."))
                Return SessionUser
            End If
            objResp.SetAttribute("session", "unspecified")
            Return Nothing
        End If
        SyncLock mobjSessions
            If mobjSessions.TryGetValue(strSession, strId) Then
                If Now.Subtract(mobjSessionTimes(strSession)).TotalMinutes > SESSION_IDLE_MINUTES Then
                    mobjSessions.Remove(strSession)
                    strId = Nothing
                Else
                    mobjSessionTimes(strSession) = Now
                End If
            End If
        End SyncLock
        If strId IsNot Nothing Then SessionUser = Users.ById(strId) Else SessionUser = Nothing
        If SessionUser Is Nothing Then objResp.SetAttribute("session", "terminated")
    End Function

    ''' The user that the HTTP request authenticates: by basic credentials when it sends them, else
    ''' the users file's integrated user (as Windows authentication names the caller to the real
    ''' server); Nothing for wrong credentials or when there is no integrated user.
    Private Function HttpUser(ByVal ctx As HttpListenerContext) As XmlElement
        Dim strAuth As String = ctx.Request.Headers("Authorization")
        If strAuth IsNot Nothing AndAlso strAuth.StartsWith("Basic ", StringComparison.OrdinalIgnoreCase) Then
            Dim strPair As String = Encoding.UTF8.GetString(Convert.FromBase64String(strAuth.Substring(6).Trim()))
            Dim intColon As Integer = strPair.IndexOf(":"c)
            If intColon < 0 Then Return Nothing
            Return Users.Find(strPair.Substring(0, intColon), strPair.Substring(intColon + 1))
        End If
        Return Users.Integrated()
    End Function

    ''' Asks for basic credentials; a client that has a name and password sends the request again
    ''' with them.
    Private Sub Challenge(ByVal ctx As HttpListenerContext)
        ctx.Response.StatusCode = HttpStatusCode.Unauthorized
        ctx.Response.AddHeader("WWW-Authenticate", "Basic realm=""application server""")
    End Sub

    ''' Server type 1 logs in by an empty POST to the address itself: the page names the user number
    ''' in a script line that the client reads (tab, stUser = "N", line end).
    Private Sub LoginPage(ByVal ctx As HttpListenerContext)
        Dim objUser As XmlElement = HttpUser(ctx)
        If objUser Is Nothing Then
            Challenge(ctx)
            Return
        End If
        SendText(ctx, "<html><head><script type=""text/javascript"">" & vbCrLf & vbTab & "stUser = """ & objUser.GetAttribute("id") & """" & vbCrLf &
                 "</script></head><body></body></html>" & vbCrLf, "text/html")
    End Sub

    ''' A SOAP gate: the posted envelope's run-action runs the action named by it (else by the gate)
    ''' and the answer is its response envelope.
    Private Sub SoapGate(ByVal ctx As HttpListenerContext, ByVal strBody As String, ByVal strGate As String)
        Dim objReq As New XmlDocument
        Dim objOut As New XmlDocument
        If HttpUser(ctx) Is Nothing Then
            Challenge(ctx)
            Return
        End If
        Try
            objReq.LoadXml(strBody)
            objOut.AppendChild(objOut.ImportNode(Answers.ActionEnvelope(objReq.DocumentElement, strGate, objOut), True))
        Catch ex As Exception
            objOut = New XmlDocument
            objOut.AppendChild(objOut.CreateElement("response")).AppendChild(ErrorElm(objOut, If(TypeOf ex Is ServerError, CType(ex, ServerError).Number, 500), ex.Message))
        End Try
        SendXml(ctx, objOut)
    End Sub

    ' ---- site files over HTTP GET

    Private Sub ServeSiteFile(ByVal ctx As HttpListenerContext, ByVal strPath As String)
        Dim strFile As String
        Try
            strFile = SitePath(strPath)
        Catch ex As ServerError
            ctx.Response.StatusCode = HttpStatusCode.Forbidden
            Return
        End Try
        If Directory.Exists(strFile) Then
            ' a folder shows its home page
            For Each strHome As String In {"base.htm", "index.htm", "index.html", "default.htm"}
                If File.Exists(Path.Combine(strFile, strHome)) Then strFile = Path.Combine(strFile, strHome) : Exit For
            Next
        End If
        If Not File.Exists(strFile) Then strFile = AnyCaseFile(strFile)
        If Not File.Exists(strFile) Then
            ctx.Response.StatusCode = HttpStatusCode.NotFound
            Return
        End If
        Dim arrBytes() As Byte = File.ReadAllBytes(strFile)
        ctx.Response.ContentType = ContentType(Path.GetExtension(strFile))
        ctx.Response.ContentLength64 = arrBytes.Length
        ctx.Response.OutputStream.Write(arrBytes, 0, arrBytes.Length)
    End Sub

    ''' The site file at a path whatever the case of its names, as the server (IIS on Windows) finds it
    ''' (branch-transfer asks for roles/r0000001/...); the path itself when there is none.
    Private Function AnyCaseFile(ByVal strFile As String) As String
        Dim strFound As String = mstrSite
        For Each strPart As String In strFile.Substring(mstrSite.Length).Split({"/"c}, StringSplitOptions.RemoveEmptyEntries)
            If Not Directory.Exists(strFound) Then Return strFile
            strFound = Directory.EnumerateFileSystemEntries(strFound).FirstOrDefault(Function(s) String.Equals(Path.GetFileName(s), strPart, StringComparison.OrdinalIgnoreCase))
            If strFound Is Nothing Then Return strFile
        Next
        Return strFound
    End Function

    Private Function ContentType(ByVal strExt As String) As String
        Select Case strExt.ToLowerInvariant()
            Case ".xml", ".xsl", ".xslt", ".xsd", ".mxl", ".xcf", ".cax" : Return "text/xml"
            Case ".htm", ".html" : Return "text/html"
            Case ".css" : Return "text/css"
            Case ".js" : Return "application/javascript"
            Case ".txt" : Return "text/plain"
            Case ".png" : Return "image/png"
            Case ".gif" : Return "image/gif"
            Case ".jpg", ".jpeg" : Return "image/jpeg"
            Case Else : Return "application/octet-stream"
        End Select
    End Function

    ' ---- shared helpers

    ''' The full path of a path relative to the site folder (slashes or backslashes); one that leads
    ''' out of it is refused.
    Friend Function SitePath(ByVal strRel As String) As String
        Return InFolder(mstrSite, strRel)
    End Function

    Friend Function InFolder(ByVal strFolder As String, ByVal strRel As String) As String
        Dim strFull As String = Path.GetFullPath(Path.Combine(strFolder, strRel.Replace("\"c, "/"c).TrimStart("/"c)))
        If strFull <> strFolder AndAlso Not strFull.StartsWith(strFolder & "/") Then
            Throw New ServerError(403, "The path '" & strRel & "' leads out of the stand-in's folder.")
        End If
        Return strFull.TrimEnd("/"c)
    End Function

    Friend Function ErrorElm(ByVal objOut As XmlDocument, ByVal intNumber As Integer, ByVal strDetail As String) As XmlElement
        ErrorElm = objOut.CreateElement("error")
        ErrorElm.SetAttribute("number", CStr(intNumber))
        ErrorElm.SetAttribute("detail", strDetail)
    End Function

    Private Sub SendXml(ByVal ctx As HttpListenerContext, ByVal objOut As XmlDocument)
        SendText(ctx, objOut.DocumentElement.OuterXml, "text/xml")
    End Sub

    Private Sub SendText(ByVal ctx As HttpListenerContext, ByVal strText As String, ByVal strType As String)
        Dim arrBytes() As Byte = Encoding.UTF8.GetBytes(strText)
        ctx.Response.ContentType = strType & "; charset=utf-8"
        ctx.Response.ContentLength64 = arrBytes.Length
        ctx.Response.OutputStream.Write(arrBytes, 0, arrBytes.Length)
    End Sub

End Module

''' An error that the stand-in answers as error[@number @detail].
Public Class ServerError
    Inherits Exception
    Public ReadOnly Number As Integer
    Public Sub New(ByVal intNumber As Integer, ByVal strDetail As String)
        MyBase.New(strDetail)
        Number = intNumber
    End Sub
End Class

''' The users file, users.xml: user elements with userid and password, the attributes that
''' get-user answers (id, name, userid, email, role, r_admin, r_import, r_export, ...), and
''' integrated='true' on the one user a login without a name and password gets.
Module Users

    Private Function All() As XmlNodeList
        Dim objDoc As New XmlDocument
        objDoc.Load(Path.Combine(Program.mstrData, "users.xml"))
        Return objDoc.SelectNodes("/users/user")
    End Function

    Friend Function Find(ByVal strUserId As String, ByVal strPassword As String) As XmlElement
        For Each objUser As XmlElement In All()
            If objUser.GetAttribute("userid") = strUserId And objUser.GetAttribute("password") = strPassword And strUserId <> "" Then Return objUser
        Next
        Return Nothing
    End Function

    Friend Function ById(ByVal strId As String) As XmlElement
        For Each objUser As XmlElement In All()
            If objUser.GetAttribute("id") = strId Then Return objUser
        Next
        Return Nothing
    End Function

    Friend Function Integrated() As XmlElement
        For Each objUser As XmlElement In All()
            If objUser.GetAttribute("integrated") = "true" Then Return objUser
        Next
        Return Nothing
    End Function

End Module
