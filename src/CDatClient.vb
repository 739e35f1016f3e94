Option Compare Text
Option Explicit On

''' <summary>
''' Client for one remote application server. Each public request method builds an XML request,
''' sends it through GetXMLFromServer over one shared XMLHTTP object, and checks the reply. Login
''' state, session id, cached versions and user details live in the fields below and are shared by
''' all calls.
''' </summary>
Friend Class CDatClient

    ''' <summary>
    ''' Most public methods clear this at the start. When a call runs with blnTreatException it is
    ''' filled from Err.Description, so callers check sError instead of catching an exception.
    ''' </summary>
    Private mstrError As String ' last error message
    ''' <summary>
    ''' Filled either by parsing the HTTP login page (HTTPAlvaroLogin) or from the user-details id
    ''' (XMLAlvaroLogin). Exposed through UserNo and sent back in get-user requests.
    ''' </summary>
    Private mstrUserNo As String 'uživatel, za kterého je kde client přihlášen

    ''' <summary>
    ''' A single XMLHTTP60 instance is reused by every request, so ResponseText, XHttp and the
    ''' status fields always describe only the most recent request sent by this object.
    ''' </summary>
    Private mobjXhttp As New MSXML2.XMLHTTP60 'comunications object

    ''' <summary>
    ''' Only SrvPingAndSocketTest sets this and LogoffServer clears it. OnLine needs it together
    ''' with mblnEntered.
    ''' </summary>
    Private mblnRunning As Boolean 'true když běží quavarelServer
    ''' <summary>
    ''' Set from the result of LoginToServer. In glbFxnClient mode, GetXMLFromServer refuses to send
    ''' anything while this is False.
    ''' </summary>
    Private mblnEntered As Boolean 'true když je client přihlášen (a tedy v případě Client/Server i spojen se serverem)

    ''' <summary>
    ''' Stored without a trailing slash (see the FxnServerAddress setter), so joining it with "/"
    ''' and a path segment gives exactly one slash.
    ''' </summary>
    Private mstrFxnServerAddress As String ' FULL adresa serveru, na kterém běží alvaro v módu Client/Server
    ''' <summary>
    ''' Selects both the login routine and the send branch in GetXMLFromServer. 0 means not yet set;
    ''' the FxnServerAddress getter turns it into glbFxnMarshaller.
    ''' </summary>
    Private mintFxnServerType As Short ' typ application serveru: 3 - FSS; 2 - Marshaller ;1 - solve.asp

    ''' <summary>
    ''' When True, login shows the password dialog and retries failed logins instead of giving up
    ''' after the first attempt.
    ''' </summary>
    Private mblnEnforcePassword As Boolean 'vynutit zadání uživ. jména a hesla - platí i pro HTTP komunikaci
    ''' <summary>
    ''' Changing this through FxnCombinatedAuth also switches mstrLoginEnvelope between "basic-auth"
    ''' and "request".
    ''' </summary>
    Private mblnCombinatedAuth As Boolean = False 'autentifikace Windows i uživ. jménem a heslem - platí pro marshaller
    Private mstrLastResponseText As String ' ResponseText posledni HTTP requestu serveru

    ''' <summary>
    ''' Cache of the last get-versions response. GetServerVers reuses it when asked to skip the
    ''' request.
    ''' </summary>
    Private mobjVersionsElem As MSXML2.IXMLDOMElement = Nothing  'element uchovávající verze tabulek
    ''' <summary>
    ''' Filled by XMLAlvaroLogin or lazily by UserInfoElem, and cleared by LogoffServer. The User*
    ''' properties read their attributes from it.
    ''' </summary>
    Private mobjUserElem As MSXML2.IXMLDOMElement  'element uchovávající data uživatele

    ''' <summary>
    ''' Reset to 0 at the start of every GetXMLFromServer call and filled only in the
    ''' marshaller/server branch, so in client mode it stays 0.
    ''' </summary>
    Private mintLastRespStatus As Short 'stavový kód posledni reakce application serveru na request klienta
    Private mstrLastRespStatus As String 'status.text posledni reakce application serveru na request klienta

    ''' <summary>
    ''' Once XMLAlvaroLogin stores it, GetXMLFromServer adds it as a "session" attribute to every
    ''' request that does not go to a SOAP gate.
    ''' </summary>
    Private mstrSessionId As String  'id session (v případě nutnosti přihlášení k application serveru)
    ''' <summary>
    ''' One dialog instance lives as long as this object, so a name and password entered once are
    ''' reused for later logins and as HTTP credentials on every request.
    ''' </summary>
    Private mobjLogDlg As New dlgLogin 'přihlašovací formulář
    ''' <summary>
    ''' Root element name of the login request. It stays "" until the FxnServerAddress getter or the
    ''' FxnCombinatedAuth setter sets it to "request" or "basic-auth".
    ''' </summary>
    Private mstrLoginEnvelope As String = ""

    ''' <summary>
    ''' Reading this property has side effects: it fills in defaults for the server type and the
    ''' login envelope. Most request paths read it before sending, so the defaults get applied
    ''' without an explicit setup call.
    ''' </summary>
    Public Property FxnServerAddress() As String
        Get
            FxnServerAddress = mstrFxnServerAddress
            ' 0 means unset, and the marshaller type is chosen as the default.
            If FxnServerType = 0 Then FxnServerType = glbFxnMarshaller
            ' GetXMLFromServer compares request root names against this value to recognise a login
            ' envelope, so it must not stay empty.
            If mstrLoginEnvelope = "" Then mstrLoginEnvelope = "request"
        End Get
        Set(ByVal Value As String)
            If Microsoft.VisualBasic.Right(Value, 1) = "/" Then
                mstrFxnServerAddress = Microsoft.VisualBasic.Mid(Value, 1, Len(Value) - 1)
            Else : mstrFxnServerAddress = Value
            End If
        End Set
    End Property

    Public Property FxnCombinatedAuth() As Boolean
        Get

            FxnCombinatedAuth = mblnCombinatedAuth
        End Get
        Set(ByVal Value As Boolean)
            mblnCombinatedAuth = Value
            ' With the "basic-auth" root, GetXMLFromServer sends the login request without
            ' wrapping it in a request element.
            If mblnCombinatedAuth = True Then
                mstrLoginEnvelope = "basic-auth"
            Else
                mstrLoginEnvelope = "request"
            End If
        End Set
    End Property


    Public Property FxnServerType() As Short
        Get
            FxnServerType = mintFxnServerType
        End Get
        Set(Value As Short)
            mintFxnServerType = Value
        End Set
    End Property

    Public Property EnforcePassword() As Boolean
        Get
            EnforcePassword = mblnEnforcePassword
        End Get
        Set(ByVal Value As Boolean)
            mblnEnforcePassword = Value
        End Set
    End Property

    ''' <summary>
    ''' Three stages, each ending with False when it throws: parse the address, ping the host, then
    ''' open a TCP connection to the address's host and port within the timeout. An empty address
    ''' returns False without touching mblnRunning.
    ''' </summary>
    Public Function SrvPingAndSocketTest(Optional ByVal lngTimeoutMilisecs As Long = 2500) As Boolean
        Dim uriAddress As Uri

        If FxnServerAddress = "" Then Exit Function

        Try
            ' This parse only validates the address. An invalid URI marks the server as not
            ' running.
            uriAddress = New Uri(FxnServerAddress)
        Catch ex As Exception
            SrvPingAndSocketTest = False
            mblnRunning = False
            Exit Function
        End Try

        Try
            uriAddress = New Uri(FxnServerAddress)
            ' A false ping result does not end the test, because the socket stage below overwrites
            ' the return value. Only an exception here ends the method early.
            SrvPingAndSocketTest = My.Computer.Network.Ping(uriAddress, CInt(lngTimeoutMilisecs))
        Catch ex As Exception
            SrvPingAndSocketTest = False
            mblnRunning = False
            Exit Function
        End Try

        Try
            Dim socTest As New System.Net.Sockets.TcpClient()
            socTest.ReceiveTimeout = CInt(lngTimeoutMilisecs)
            socTest.SendTimeout = CInt(lngTimeoutMilisecs)
            ' Connects asynchronously so the wait can be bounded by the timeout. When the address
            ' has no explicit port, Uri supplies the scheme's default, for example 80 for http.
            Dim connHandler As IAsyncResult = socTest.BeginConnect(uriAddress.Host, uriAddress.Port, Nothing, Nothing)
            ' WaitOne is True when the connect attempt finished in time. If it finished with a
            ' failure, EndConnect throws and the catch returns False.
            SrvPingAndSocketTest = connHandler.AsyncWaitHandle.WaitOne(CInt(lngTimeoutMilisecs), False)
            If SrvPingAndSocketTest Then socTest.EndConnect(connHandler)
            socTest.Close()
        Catch ex As Exception
            SrvPingAndSocketTest = False
            ' mblnRunning keeps its previous value when this stage throws.
            Exit Function
        End Try

        ' Reached only when all three stages completed without an exception. The socket result
        ' becomes the running flag.
        mblnRunning = SrvPingAndSocketTest

    End Function

    ''' <summary>
    ''' Converts the "master" attribute of the server's version list to a number. Any value below
    ''' rpData.MinMasterVer is raised to that minimum.
    ''' </summary>
    Public Function GetMasterVers(Optional ByRef blnTreatException As Boolean = False, Optional ByRef blnRefreshOnServer As Boolean = False, Optional ByRef blnSkipRequest As Boolean = False) As Long
        GetMasterVers = rpU.ConvertToLngLng(GetServerVers("master", blnTreatException, blnRefreshOnServer, blnSkipRequest))
        If GetMasterVers < rpData.MinMasterVer Then GetMasterVers = rpData.MinMasterVer
    End Function

    ''' <summary>
    ''' Returns one attribute of the get-versions element, named by strVersionCategory. A missing
    ''' attribute or node gives "".
    ''' </summary>
    Public Function GetServerVers(Optional ByRef strVersionCategory As String = "master", Optional ByRef blnTreatException As Boolean = False, Optional ByRef blnRefreshOnServer As Boolean = False, Optional ByRef blnSkipRequest As Boolean = False) As String
        Dim objNextNode As MSXML2.IXMLDOMNode
        Dim objDomResDoc As New MSXML2.DOMDocument60

        mstrError = ""
        GetServerVers = ""
        ' With blnTreatException False, errors reach the caller. With True they jump to L0, the
        ' message lands in mstrError and the function returns its default. The same pattern
        ' appears in most methods below.
        If blnTreatException Then On Error GoTo L0

        ' The server is asked again unless the caller wants to skip the request and a cached
        ' answer already exists.
        If blnSkipRequest = False Or mobjVersionsElem Is Nothing Then
            objDomResDoc.setProperty("SelectionLanguage", "XPath")
            objDomResDoc.async = False
            ' With blnRefreshOnServer the request carries refresh='true'.
            objDomResDoc.loadXML("<?xml version='1.0' encoding='utf-8'?><request><get-versions" & IIf(blnRefreshOnServer, " refresh='true'", "") & "/></request>")
            ' The whole response root is cached, which is why the lookup below searches with "//"
            ' rather than a fixed path.
            mobjVersionsElem = GetXMLFromServer(objDomResDoc.documentElement)
        End If
        objNextNode = mobjVersionsElem.selectSingleNode("//get-versions")
        GetServerVers = GetXmlAttr(objNextNode, strVersionCategory)

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0
    End Function

    Public Function GetFxnDate(Optional ByRef blnInsertApostrofs As Boolean = False, Optional ByRef blnTreatException As Boolean = False, Optional ByRef blnWithTime As Boolean = False) As String
        Dim objResElm As MSXML2.IXMLDOMElement

        mstrError = ""
        If blnTreatException Then On Error GoTo L0

        ' Takes the server's current date through an SQL query instead of the local clock.
        ' GetFxnSqlQryResult returns the unwrapped result element, so "result/row" is relative to
        ' it.
        objResElm = GetFxnSqlQryResult("SELECT GETDATE() as 'date'").selectSingleNode("result/row")
        GetFxnDate = GetXmlAttr(objResElm, "date")
        ' Keeps the first 10 characters, which is the yyyy-mm-dd part of a value shaped like
        ' yyyy-mm-ddThh:mm:ss.
        If Not blnWithTime Then GetFxnDate = Left(GetFxnDate, 10)
        ' Quotes the value so it can go straight into an SQL string literal.
        If blnInsertApostrofs Then GetFxnDate = "'" & GetFxnDate & "'"

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Turns a value shaped like "yyyy-mm-ddThh:mm" into "dd.mm.yyyy". An empty attribute, or a
    ''' date part that is not exactly 10 characters long, gives "".
    ''' </summary>
    Public Function ConvFxnDateAttrToStr(ByRef objNode As MSXML2.IXMLDOMElement, ByRef strAttrName As String) As String
        ConvFxnDateAttrToStr = GetXmlAttr(objNode, strAttrName)
        If ConvFxnDateAttrToStr = "" Then Exit Function
        ConvFxnDateAttrToStr = Split(ConvFxnDateAttrToStr, "T")(0)
        If Not Len(ConvFxnDateAttrToStr) = 10 Then
            ConvFxnDateAttrToStr = ""
        Else
            ' Reassembles the parts: the last 2 characters are the day, characters 6-7 the month
            ' and the first 4 the year.
            ConvFxnDateAttrToStr = Microsoft.VisualBasic.Right(ConvFxnDateAttrToStr, 2) & "." & Mid(ConvFxnDateAttrToStr, 6, 2) & "." & Microsoft.VisualBasic.Left(ConvFxnDateAttrToStr, 4)
        End If
    End Function

    ''' <summary>
    ''' Sends one SELECT wrapped as sql-query/select and returns the element below the response
    ''' root. The select type defaults to "vb-client" when none is given.
    ''' </summary>
    Public Function GetFxnSqlQryResult(ByRef strQuery As String, Optional ByRef strType As String = "", Optional ByRef blnTreatException As Boolean = False) As MSXML2.IXMLDOMElement
        Dim objResDom As New MSXML2.DOMDocument60

        GetFxnSqlQryResult = Nothing
        mstrError = ""
        If blnTreatException Then On Error GoTo L0

        objResDom.setProperty("SelectionLanguage", "XPath")
        objResDom.async = False
        If strType = "" Then strType = "vb-client"
        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><sql-query><select type='" & strType & "'/></sql-query>")
        ' CRLF becomes a space. Assigning through .text makes the DOM escape characters such as <
        ' and & in the query.
        objResDom.documentElement.firstChild.text = Replace(strQuery, vbCrLf, " ")
        GetFxnSqlQryResult = GetXMLFromServer(objResDom.documentElement)

        If blnTreatException Then On Error GoTo L0

        ' Either an error element anywhere in the reply or a processing instruction as its first
        ' child counts as failure. Error 110 carries the whole reply XML as its description.
        If GetFxnSqlQryResult.selectNodes("//error").length > 0 Or GetFxnSqlQryResult.firstChild.nodeType = MSXML2.DOMNodeType.NODE_PROCESSING_INSTRUCTION Then _
            Err.Raise(110, strQuery, GetFxnSqlQryResult.xml)
        ' Removes the response wrapper, so callers get the result element and can select relative
        ' paths such as "result/row".
        If GetFxnSqlQryResult.nodeName = "response" Then GetFxnSqlQryResult = GetFxnSqlQryResult.firstChild

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' The two arrays are read in pairs up to the shorter one. For example 3 types and 2 keys give
    ''' lngMin = 1, so two document elements are requested and the third type is ignored.
    ''' </summary>
    Public Function GetDocumentSetElm(ByRef strDocType() As String, ByRef lngDKey() As Long, Optional ByRef blnTreatException As Boolean = False) As MSXML2.IXMLDOMElement
        Dim objResDom As New MSXML2.DOMDocument60
        Dim objNewNode As MSXML2.IXMLDOMElement
        Dim lngIndex As Long
        Dim lngMin As Long


        lngMin = Math.Min(UBound(strDocType), UBound(lngDKey))
        GetDocumentSetElm = Nothing
        mstrError = ""
        If blnTreatException Then On Error GoTo L0

        objResDom.setProperty("SelectionLanguage", "XPath")
        objResDom.async = False
        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><get-document/>")
        For lngIndex = 0 To lngMin
            objNewNode = rpU.InsertElm(objResDom.documentElement, "document")
            objNewNode.setAttribute("type", strDocType(lngIndex))
            ' dkey is set from a Long, so the attribute holds its decimal text.
            objNewNode.setAttribute("dkey", lngDKey(lngIndex))
        Next

        objNewNode = GetXMLFromServer(objResDom.documentElement)
        ' "document-set[*]" matches only a document-set element that has at least one child
        ' element, so an empty set is treated as not found.
        GetDocumentSetElm = objNewNode.selectSingleNode("document-set[*]")
        If GetDocumentSetElm Is Nothing Then
            Err.Raise(0, , "Žádný dokument nebyl nalezen nebo nemáte požadovaný přístup.")
        End If

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        ' The failure prefix goes in front of the underlying error text.
        mstrError = "Získání požadovaných dokumentů se nezdařilo. " & Err.Description
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Same request shape as GetFxnSqlQryResult, but it returns the row nodes directly. strType has
    ''' no default here, and line breaks in the query are sent unchanged.
    ''' </summary>
    Public Function GetFxnSqlQryResultNdLst(ByRef strQuery As String, ByRef strType As String, Optional ByRef blnTreatException As Boolean = False, Optional blnAlertTreatedException As Boolean = False) As MSXML2.IXMLDOMNodeList
        Dim objResDom As New MSXML2.DOMDocument60
        Dim objResElm As MSXML2.IXMLDOMElement

        mstrError = ""
        If blnTreatException Then On Error GoTo L0

        objResDom.setProperty("SelectionLanguage", "XPath")
        objResDom.async = False
        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><sql-query><select type='" & strType & "'/></sql-query>")
        objResDom.documentElement.firstChild.text = strQuery
        objResElm = GetXMLFromServer(objResDom.documentElement)
        If blnTreatException Then On Error GoTo L0

        ' Same failure test as GetFxnSqlQryResult. The raised message combines localized texts,
        ' the query and the reply XML.
        If objResElm.selectNodes("//error").length > 0 Or objResElm.firstChild.nodeType = MSXML2.DOMNodeType.NODE_PROCESSING_INSTRUCTION Then _
            Err.Raise(110, "objResElm", rpLang("CDatClient", 1, 1, 1, False, "", False) & vbCrLf & strQuery & vbCrLf & rpLang("CDatClient", 1, 1, 2, False, "", False) & vbCrLf & objResElm.xml)
        ' The path is relative to the response root, so it returns every row of the first result.
        GetFxnSqlQryResultNdLst = objResElm.selectNodes("sql-query-result/result/row")

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        ' Shown only when the error was caught here and the caller asked for an alert.
        If blnAlertTreatedException Then MsgBox("Select data error: " & vbCrLf & mstrError, , rpData.Caption)
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Sends several SELECTs in one sql-query request, one select element per query, and returns
    ''' the element below the response root.
    ''' </summary>
    Public Function GetFxnSqlMultiQryResult(ByRef strQuery() As String, ByRef strTypes() As String, Optional ByRef blnTreatException As Boolean = False) As MSXML2.IXMLDOMElement
        Dim objResDom As New MSXML2.DOMDocument60
        Dim objSelectNd As MSXML2.IXMLDOMElement
        Dim strMargin As String
        Dim shtIndex As Short

        mstrError = ""
        If blnTreatException Then On Error GoTo L0

        objResDom.setProperty("SelectionLanguage", "XPath")
        objResDom.async = False
        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><sql-query></sql-query>")
        For shtIndex = 0 To UBound(strQuery)
            objSelectNd = objResDom.documentElement.appendChild(objResDom.createElement("select"))
            ' When strTypes is shorter, the missing types default to 1-based names. For example 3
            ' queries with a one-element strTypes give strTypes(0), "query-2" and "query-3".
            strMargin = "query-" & shtIndex + 1
            If UBound(strTypes) >= shtIndex Then strMargin = strTypes(shtIndex)
            objSelectNd.setAttribute("type", strMargin)
            objSelectNd.text = strQuery(shtIndex)
        Next shtIndex
        GetFxnSqlMultiQryResult = GetXMLFromServer(objResDom.documentElement)

        If blnTreatException Then On Error GoTo L0

        ' Failure is either a root named "error" or a processing instruction as the first node two
        ' levels down.
        If GetFxnSqlMultiQryResult.nodeName = "error" Or GetFxnSqlMultiQryResult.firstChild.firstChild.nodeType = MSXML2.DOMNodeType.NODE_PROCESSING_INSTRUCTION Then _
            Err.Raise(110, "GetFxnSqlMultiQryResult", rpLang("CDatClient", 1, 2, 1, False, "", False) & vbCrLf & Join(strQuery, vbCrLf) & vbCrLf & rpLang("CDatClient", 1, 2, 2, False, "", False) & vbCrLf & GetFxnSqlMultiQryResult.xml)
        If GetFxnSqlMultiQryResult.nodeName = "response" Then GetFxnSqlMultiQryResult = GetFxnSqlMultiQryResult.firstChild

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Reads one settings record. The request is built in objResDoc, or in a new document when the
    ''' caller passes none, and the reply is loaded into that same document.
    ''' </summary>
    Public Function GetSetting_Renamed(ByRef strType As String, Optional ByRef strTbId As String = "", Optional ByRef blnLock As Boolean = False, Optional ByRef strUserNo As String = "", Optional ByRef blnTreatException As Boolean = False,
                                       Optional ByRef objResDoc As MSXML2.DOMDocument60 = Nothing,
                                       Optional ByVal blnSetXmlPrefix As Boolean = False) _
                                         As MSXML2.IXMLDOMElement
        Dim objNewNode As MSXML2.IXMLDOMElement
        Dim objSetNode As MSXML2.IXMLDOMElement

        ' objResDoc is ByRef, so the caller's variable now holds the document, which will contain
        ' the server's reply rather than the request.
        If objResDoc Is Nothing Then objResDoc = New MSXML2.DOMDocument60
        mstrError = ""
        If blnTreatException Then On Error GoTo L0

        objResDoc.setProperty("SelectionLanguage", "XPath")
        objResDoc.async = False
        objNewNode = objResDoc.appendChild(objResDoc.createElement("request"))
        objNewNode = objNewNode.appendChild(objResDoc.createElement("get-settings"))
        objNewNode.setAttribute("type", strType)
        ' A user of "" or "0" is omitted, which leaves the choice of user to the server.
        If strUserNo <> "" And strUserNo <> "0" Then objNewNode.setAttribute("user", strUserNo)
        If strTbId <> "" Then objNewNode.setAttribute("tb-id", strTbId)
        If blnLock Then
            objNewNode.setAttribute("lock", "true")
        End If
        ' objResDoc is passed on so the reply lands in the caller's document. blnSetXmlPrefix
        ' controls whether an XML declaration is put in front of the reply before parsing.
        objSetNode = GetXMLFromServer(objNewNode, , blnTreatException, , , objResDoc, blnSetXmlPrefix)

        If blnTreatException Then On Error GoTo L0

        ' getAttribute returns a COM null for a missing attribute, and that arrives as DBNull. The
        ' check keeps LCase from running on it.
        If Not IsDBNull(objSetNode.getAttribute("type")) Then _
            If LCase(objSetNode.getAttribute("type")) = "error" Then _
            Err.Raise(50, , rpLang("CDatClient", 1, 3, 1, False, "", False) & strType & rpLang("CDatClient", 1, 3, 2, False, "", False) & vbCrLf & objSetNode.xml)
        ' A "fail" status on the root or on its first child is treated as failure, but only when
        ' the root has a status attribute.
        If Not IsDBNull(objSetNode.getAttribute("status")) Then If LCase(GetXmlAttr(objSetNode, "status")) = "fail" _
            Or LCase(GetXmlAttr(objSetNode.firstChild, "status")) = "fail" _
            Then Err.Raise(50, , rpLang("CDatClient", 1, 4, 1, False, "", False) & strType & rpLang("CDatClient", 1, 4, 2, False, "", False) & rpLang("CDatClient", 1, 4, 3, False, "", False))

        ' The root element of the document that now holds the reply.
        GetSetting_Renamed = objSetNode.ownerDocument.documentElement

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Saves, or deletes when objSettElm is Nothing, one settings record. The part of strType after
    ''' the first hyphen decides whether it is saved as a table file.
    ''' </summary>
    Public Function SaveSetting_Renamed(ByRef strType As String, Optional ByRef strTbId As String = "", Optional ByRef objSettElm As MSXML2.IXMLDOMElement = Nothing, Optional ByRef blnLock As Boolean = False, Optional ByRef strUserNo As String = "", Optional ByRef blnTreatException As Boolean = False) As Boolean
        Dim objNodeList As MSXML2.IXMLDOMNodeList
        Dim objNewNode As MSXML2.IXMLDOMElement
        Dim objSubNode As MSXML2.IXMLDOMElement
        Dim objSetNode As MSXML2.IXMLDOMElement
        Dim shtIndex As Short

        Dim strTmpString As String

        Dim objResDom As New MSXML2.DOMDocument60

        mstrError = ""
        If blnTreatException Then On Error GoTo L0

        ' A hyphen is required at position 2 or later. "grid-table" passes, while "-table" or
        ' "grid" raise error 55.
        If InStr(2, strType, "-") = 0 Then Err.Raise(55, "SaveSetting", rpLang("CDatClient", 1, 5, 1, False, "", False))

        objResDom.async = False
        objSetNode = objResDom.appendChild(objResDom.createElement("request"))
        objSetNode = objSetNode.appendChild(objResDom.createElement("save-settings"))
        objSetNode.setAttribute("type", strType)
        If strUserNo <> "" And strUserNo <> "0" Then objSetNode.setAttribute("user", strUserNo)
        If blnLock Then objSetNode.setAttribute("lock", "true")

        ' For example "grid-table" gives "table" and takes the table-file branch. Any other suffix
        ' takes the plain branch.
        If Split(strType, "-")(1) = "table" Then
            objSubNode = objSetNode.appendChild(objResDom.createElement("table-file"))
            objSetNode.setAttribute("tb-id", strTbId)
            If objSettElm Is Nothing Then
                objSetNode.setAttribute("delete", "true")
            Else
                ' For a "table" element, a shallow clone of the root gets deep copies of every
                ' child except nested table elements, and then the first view/flags element is
                ' removed from the copy. The caller's element stays unchanged.
                If objSettElm.nodeName = "table" Then
                    objNewNode = objSubNode.appendChild(objSettElm.cloneNode(False))
                    objNodeList = objSettElm.selectNodes("./*[name()!='table']")
                    For shtIndex = 0 To objNodeList.length - 1
                        objNewNode.appendChild(objNodeList(shtIndex).cloneNode(True))
                    Next
                    objSubNode = objNewNode.selectSingleNode("view/flags")
                    If Not objSubNode Is Nothing Then objSubNode.parentNode.removeChild(objSubNode)
                Else
                    ' Any other element is copied whole, with all its descendants.
                    objNewNode = objSubNode.appendChild(objSettElm.cloneNode(True))
                End If
            End If
        Else
            If objSettElm Is Nothing Then
                objSetNode.setAttribute("delete", "true")
            Else
                ' Unlike the table branch, the caller's element itself is appended, not a clone.
                objSetNode.appendChild(objSettElm)
            End If
        End If

        objSetNode = GetXMLFromServer(objSetNode, , blnTreatException)

        If blnTreatException Then On Error GoTo L0

        ' Nothing comes back only when GetXMLFromServer caught an error, which happens when
        ' blnTreatException is True.
        If objSetNode Is Nothing Then
            Err.Raise(56, "SaveSetting", rpLang("CDatClient", 1, 6, 1, False, "", False) & strType & "'." & vbCrLf & rpLang("CDatClient", 1, 6, 2, False, "", False))
        Else
            If Not IsDBNull(objSetNode.getAttribute("type")) Then _
                If LCase(objSetNode.getAttribute("type")) = "error" Then _
                Err.Raise(0, , rpLang("CDatClient", 1, 7, 1, False, "", False) & strType & "'." & vbCrLf & objSetNode.xml)
            If Not IsDBNull(objSetNode.getAttribute("status")) Then If LCase(GetXmlAttr(objSetNode, "status")) = "fail" Then _
                Err.Raise(0, , rpLang("CDatClient", 1, 8, 1, False, "", False) & strType & rpLang("CDatClient", 1, 8, 2, False, "", False))
        End If
        ' Reached only when no error was raised. With blnTreatException, a failure returns False.
        SaveSetting_Renamed = True

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Fetches one document by type and key and returns the element named after the type inside the
    ''' document-set of the reply.
    ''' </summary>
    Public Function GetSingleDocumentElm(ByRef strDocType As String, ByRef lngDKey As Long, Optional ByRef blnTreatException As Boolean = False, Optional ByRef blnAlertTreatedException As Boolean = False) As MSXML2.IXMLDOMElement
        Dim objResDom As New MSXML2.DOMDocument60

        GetSingleDocumentElm = Nothing
        mstrError = ""
        If blnTreatException Then On Error GoTo L0

        objResDom.setProperty("SelectionLanguage", "XPath")
        objResDom.async = False
        ' Type and key are built into the XML text as they are, so the type must be a valid
        ' element name and must not contain an apostrophe.
        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><get-document><document type='" & strDocType & "' dkey='" & lngDKey & "'/></get-document>")
        GetSingleDocumentElm = GetXMLFromServer(objResDom.documentElement)
        ' Relative to the response root. A reply without that element leaves Nothing, which is
        ' reported as not found.
        GetSingleDocumentElm = GetSingleDocumentElm.selectSingleNode("document-set/" & strDocType)
        If GetSingleDocumentElm Is Nothing Then Err.Raise(0, , "Dokument nebyl nalezen nebo k němu nemáte přístup.")

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = "Získání dokumentu " & strDocType & " s klíčem " & lngDKey & " se nezdařilo. " & Err.Description
        On Error GoTo 0
        ' The alert comes after error handling has been reset, so a failure inside MsgBox is not
        ' caught by this method.
        If blnAlertTreatedException Then MsgBox(mstrError, , rpData.Caption)
    End Function

    ''' <summary>
    ''' Sends a deep copy of the document element and returns the key the server assigned to it. The
    ''' first child of the reply must have type "ok".
    ''' </summary>
    Public Function SaveSingleDocument(ByRef objDocElem As MSXML2.IXMLDOMElement, Optional ByRef blnTreatException As Boolean = False) As Integer
        Dim objResDom As New MSXML2.DOMDocument60
        Dim objSaveDoc As MSXML2.IXMLDOMElement

        If blnTreatException Then On Error GoTo L0

        If objDocElem Is Nothing Then Err.Raise(57, "", rpLang("CDatClient", 1, 9, 1, False, "", False))
        objResDom.async = False
        objResDom.setProperty("SelectionLanguage", "XPath")
        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><request><save-document/></request>")
        objResDom.documentElement.firstChild.appendChild(objDocElem.cloneNode(True))
        objSaveDoc = GetXMLFromServer(objResDom.documentElement)
        If GetXmlAttr(objSaveDoc.firstChild, "type") <> "ok" Then
            Err.Raise(57, "", rpLang("CDatClient", 1, 10, 1, False, "", False) & objDocElem.nodeName & rpLang("CDatClient", 1, 10, 2, False, "", False) & GetXmlAttr(objSaveDoc.selectSingleNode("save-result/error"), "detail"))
        Else
            ' The "0" prefix makes an empty dkey convert to 0. For example "0" & "42" gives "042",
            ' which becomes 42 when converted to the Integer result.
            SaveSingleDocument = "0" & GetXmlAttr(objSaveDoc.firstChild, "dkey")
        End If

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        ' On a caught error the function returns 0 and the error text is in mstrError.
        Exit Function
    End Function

    ''' <summary>
    ''' Adds one load-files element per mask. The type, path and auth arrays must be at least as
    ''' long as strFileMasks, or indexing them raises an error. The reply is loaded into objResDom,
    ''' which is returned.
    ''' </summary>
    Public Function LoadFiles(ByRef strFileTypes() As String, ByRef strFileMasks() As String, ByRef strPaths() As String, ByRef strAuth() As String, ByRef blnAsAttachs() As Boolean, Optional ByRef blnTreatException As Boolean = False, Optional ByRef objResDom As MSXML2.DOMDocument60 = Nothing) As MSXML2.DOMDocument60


        Dim objDomNode As MSXML2.IXMLDOMElement
        Dim objNewNode As MSXML2.IXMLDOMElement
        Dim lngIndex As Long

        If objResDom Is Nothing Then objResDom = New MSXML2.DOMDocument60
        mstrError = ""
        LoadFiles = Nothing
        If blnTreatException Then On Error GoTo L0

        objResDom.setProperty("SelectionLanguage", "XPath")
        objResDom.async = False
        objDomNode = objResDom.appendChild(objResDom.createElement("request"))
        For lngIndex = 0 To strFileMasks.Length - 1
            objNewNode = objDomNode.appendChild(objResDom.createElement("load-files"))
            objNewNode.setAttribute("file-type", strFileTypes(lngIndex))
            objNewNode.setAttribute("mask", strFileMasks(lngIndex))
            objNewNode.setAttribute("path", strPaths(lngIndex))
            ' An empty auth entry leaves the attribute out.
            If strAuth(lngIndex) <> "" Then objNewNode.setAttribute("auth", strAuth(lngIndex))
        Next

        ' The return value is not used. The caller reads the reply from the returned document,
        ' because GetXMLFromServer loads it into objResDom.
        GetXMLFromServer(objDomNode, , blnTreatException, , , objResDom)

        If blnTreatException Then On Error GoTo 0
        ' Returns before L0, so the error path is reached only by a jump, and it returns Nothing.
        Return objResDom

L0:
        mstrError = Err.Description
        On Error GoTo 0
        Exit Function
    End Function

    ''' <summary>
    ''' Sends text content as a save-file request. Empty content returns "" without sending
    ''' anything. The result is "ok", or the server-side path when saving as an attachment.
    ''' </summary>
    Public Function SaveSingleFile(ByRef strContent As String, ByVal strFileType As String, Optional ByVal strFileName As String = "", Optional ByRef strPath As String = "", Optional ByVal blnAsAttach As Boolean = False, Optional ByRef blnTreatException As Boolean = False, Optional ByRef objResDom As MSXML2.DOMDocument60 = Nothing, Optional ByVal blnSetXmlPrefix As Boolean = False) As String
        Dim objDomNode As MSXML2.IXMLDOMElement
        Dim objNewNode As MSXML2.IXMLDOMElement

        If objResDom Is Nothing Then objResDom = New MSXML2.DOMDocument60
        mstrError = ""
        SaveSingleFile = ""
        If strContent = "" Then Exit Function
        If blnTreatException Then On Error GoTo L0

        objResDom.setProperty("SelectionLanguage", "XPath")
        objResDom.async = False
        objDomNode = objResDom.appendChild(objResDom.createElement("request"))
        objDomNode = objDomNode.appendChild(objResDom.createElement("save-file"))
        objDomNode.setAttribute("name", strFileName)
        objDomNode.setAttribute("file-type", strFileType)
        ' The local path is converted by rpU.GetHttpSubfolder before it is sent.
        If strPath <> "" Then objDomNode.setAttribute("path", rpU.GetHttpSubfolder(strPath))
        If blnAsAttach Then objDomNode.setAttribute("attach", "true")
        ' The content travels as element text, so the DOM escapes XML special characters in it.
        objDomNode.text = strContent

        objNewNode = GetXMLFromServer(objDomNode, , blnTreatException, , , objResDom, blnSetXmlPrefix)
        If blnTreatException Then On Error GoTo L0

        ' Only a type="error" attribute on the response root is treated as failure here.
        If Not IsDBNull(objNewNode.getAttribute("type")) Then _
            If LCase(objNewNode.getAttribute("type")) = "error" Then _
            Err.Raise(55, , rpLang("CDatClient", 3, 4, 1, False, "", False) & strFileName & rpLang("CDatClient", 3, 4, 2, False, "", False) & vbCrLf & objNewNode.xml)
        If blnAsAttach Then
            ' For an attachment, the server reports the stored location in the path attribute of
            ' the first child element of the reply.
            SaveSingleFile = rpU.GetAttribute(objNewNode.firstChild, "path")
        Else
            SaveSingleFile = "ok"
        End If

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Saves an XML element as a UTF-8 file on the server. An element that is Nothing returns ""
    ''' without sending anything.
    ''' </summary>
    Public Function SaveSingleXmlFile(ByRef objDocElement As MSXML2.IXMLDOMElement, Optional ByVal strFileName As String = "", Optional ByRef strPath As String = "", Optional ByVal blnAsAttach As Boolean = False, Optional ByRef blnTreatException As Boolean = False) As String
        Dim objResDom As New MSXML2.DOMDocument60
        Dim objDomNode As MSXML2.IXMLDOMElement
        Dim objNewNode As MSXML2.IXMLDOMElement

        mstrError = ""
        SaveSingleXmlFile = ""
        If objDocElement Is Nothing Then Exit Function
        If blnTreatException Then On Error GoTo L0

        objResDom.setProperty("SelectionLanguage", "XPath")
        objResDom.async = False
        objDomNode = objResDom.appendChild(objResDom.createElement("request"))
        objDomNode = objDomNode.appendChild(objResDom.createElement("save-file"))

        objDomNode.setAttribute("codepage", "utf8")
        objDomNode.setAttribute("file-type", "xml")
        objDomNode.setAttribute("name", strFileName)
        If strPath <> "" Then objDomNode.setAttribute("path", rpU.GetHttpSubfolder(strPath))
        If blnAsAttach Then objDomNode.setAttribute("attach", "true")
        ' The cloned element has no XML declaration of its own, so it is passed as a content
        ' prefix for the server to write before the element.
        objDomNode.setAttribute("content-prefix", "<?xml version='1.0' encoding='utf-8'?>")
        objDomNode.appendChild(objDocElement.cloneNode(True))
        objNewNode = GetXMLFromServer(objDomNode, blnTreatException:=blnTreatException)
        If blnTreatException Then On Error GoTo L0

        ' When the failure was already caught inside GetXMLFromServer, a treated call just returns
        ' "". An untreated call raises error 55 with that message.
        If objNewNode Is Nothing And mstrError <> "" Then
            If blnTreatException Then Exit Function
            Err.Raise(55, , mstrError)
        Else
            ' A save-file element with type='error' or with an error child counts as failure.
            If Not objNewNode.selectSingleNode("/response/save-file[@type='error' or error]") Is Nothing Then _
                Err.Raise(55, , rpLang("CDatClient", 3, 4, 1, False, "", False) & strFileName & rpLang("CDatClient", 3, 4, 2, False, "", False) & vbCrLf & objNewNode.xml)
            If blnAsAttach Then
                SaveSingleXmlFile = rpU.GetAttribute(objNewNode.firstChild, "path")
            Else
                SaveSingleXmlFile = "ok"
            End If
        End If

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Runs a named server action once and reports whether the reply contains do-action with status
    ''' ok.
    ''' </summary>
    Public Function CallSoapAction(ByVal strActionName As String, Optional ByRef strCallType As String = "table", Optional ByRef strSaveErrorPath As String = "", Optional ByRef blnTreatException As Boolean = False, Optional ByRef blnAlertError As Boolean = False) As Boolean
        Dim objResDom As New MSXML2.DOMDocument60
        Dim objResElm As MSXML2.IXMLDOMElement

        objResDom.async = False
        CallSoapAction = False

        ' The action name is placed into attribute values as it is, so it must not contain an
        ' apostrophe or loadXML fails and the request is built from an empty document.
        objResDom.loadXML("<request><do-action call-type='table' name='" & strActionName & "' repeat='none' validity='once' failsafe='none' when-off='true'>" &
                                    "<env:Envelope xmlns:env='http://schemas.xmlsoap.org/soap/envelope/'>" &
                                        "<env:Header/>" &
                                        "<env:Body>" &
                                            "<act:run-action name='" & strActionName & "' xmlns:act='http://www.alvaro.com/actions/inner'>" &
                                                "<act:params/>" &
                                                "<act:pdk-list/>" &
                                            "</act:run-action>" &
                       "</env:Body>" &
                     "</env:Envelope>" &
                    "</do-action></request>")
        ' The root is already request, so it is not wrapped again, and it goes to the default
        ' "solve" path.
        objResElm = GetXMLFromServer(objResDom.documentElement, strSaveErrorPath, blnTreatException, blnAlertError)

        ' A Nothing reply, which occurs only when errors are treated, leaves the result False.
        If objResElm Is Nothing Then
        ElseIf Not objResElm.selectSingleNode("/response/do-action[@status='ok']") Is Nothing Then
            CallSoapAction = True
        End If
    End Function

    ''' <summary>
    ''' Runs an action with parameters and returns the sorted-table element of its reply, or
    ''' Nothing. Each entry of strParams is a name:value pair, split around the colon by rpU
    ''' helpers.
    ''' </summary>
    Public Function GetSoapPortDataNode(ByVal strActionName As String, Optional ByRef strCallType As String = "table", Optional ByRef strParams() As String = Nothing, Optional ByRef strSaveErrorPath As String = "", Optional ByRef blnTreatException As Boolean = False, Optional ByRef blnAlertError As Boolean = False) As MSXML2.IXMLDOMElement
        Dim lngIndex As Long
        ' Starts as an empty params element. When parameters exist, the first entry is replaced
        ' with the opening tag and the param elements plus a closing tag are appended after it, so
        ' Join gives a complete element.
        Dim strParamString As String() = {"<quavarel:params/>"}
        Dim objResDom As New MSXML2.DOMDocument60
        Dim objResElm As MSXML2.IXMLDOMElement

        GetSoapPortDataNode = Nothing

        If Not strParams Is Nothing Then
            ' An empty array (UBound -1) keeps the empty params element.
            If Not UBound(strParams) < 0 Then
                strParamString(0) = "<quavarel:params>"
                For lngIndex = 0 To UBound(strParams)
                    rpU.AddStringToArray(strParamString, "<quavarel:param name='" & rpU.SubstrBefore(strParams(lngIndex), ":") & "' value='" & rpU.SubstrAfter(strParams(lngIndex), ":") & "'/>")
                Next
                rpU.AddStringToArray(strParamString, "</quavarel:params>")
            End If
        End If

        objResDom.async = False
        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><request><action call-type='" & strCallType & "' name='" & strActionName & "'>" &
                                       "<env:Envelope xmlns:env='http://schemas.xmlsoap.org/soap/envelope/' xmlns:quavarel='http://www.alvaro.com/actions/inner'>" &
                                            "<env:Header/>" &
                                            "<env:Body>" &
                                                "<quavarel:run-action name='" & strActionName & "'>" & Join(strParamString, "") & "<quavarel:pdk-list/></quavarel:run-action>" &
                            "</env:Body>" &
                          "</env:Envelope>" &
                        "</action></request>")

        objResElm = GetXMLFromServer(objResDom.documentElement, strSaveErrorPath, blnTreatException, blnAlertError)

        If objResElm Is Nothing Then
        Else
            ' local-name() makes the match independent of namespace prefixes in the reply. Each
            ' level must match: action with type ok, then Envelope, Body, an action-response for
            ' this name with status ok, and finally sorted-table.
            GetSoapPortDataNode = objResElm.selectSingleNode("*[local-name()='action' and @type='ok']" &
                                    "/*[local-name()='Envelope']" &
                                        "/*[local-name()='Body']" &
                                            "/*[local-name()='action-response' and @name='" & strActionName & "' and @status='ok']" &
                                                "/*[local-name()='sorted-table']")
        End If

    End Function

    Public Function UpLoadFileByHttp(ByRef strSrcFolder As String, strHttpFolder As String, ByRef strFileName As String, Optional ByVal blnCloseConnOnLoad As Boolean = False) As Boolean
        Dim strContent As String

        ' The file is sent only when rpU.MyDir returns exactly its name for the full path.
        If rpU.MyDir(strSrcFolder & "\" & strFileName) <> strFileName Then Exit Function
        strContent = rpU.ReadBinaryFileIntoBase64(strSrcFolder & "\" & strFileName)
        ' Sent as base64 text with exception treatment on, so a failure returns False and the
        ' reason is available in sError.
        UpLoadFileByHttp = SaveSingleFile(strContent, "base64", strFileName, strHttpFolder, False, True) = "ok"
    End Function

    '- data do quavarelServeru a provest update na serveru
    Public Function SendDadUpdate(Optional ByRef blnTreatException As Boolean = False) As Boolean
        Dim objResDom As New MSXML2.DOMDocument60
        Dim objSetNode As MSXML2.IXMLDOMElement

        SendDadUpdate = False
        ' When the client is not online it logs in first, and a failed login ends with False.
        If OnLine = False Then If LoginToServer(blnTreatException) = False Then Exit Function

        objResDom.async = False
        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><request><update-dad/></request>")
        objSetNode = GetXMLFromServer(objResDom.documentElement, , blnTreatException)
        ' Any non-empty reply counts as success. No status in it is checked.
        If objSetNode Is Nothing Then Exit Function
        SendDadUpdate = True
    End Function

    '- soubory do quavarelServeru a provest update na serveru
    Public Function SendFilesUpdate(Optional ByRef strDadDir As String = "", Optional ByRef strWebDir As String = "", Optional ByRef blnTreatException As Boolean = False) As Boolean
        Dim objResDom As New MSXML2.DOMDocument60
        Dim objSetNode As MSXML2.IXMLDOMElement

        SendFilesUpdate = False
        ' Both folders are trimmed, and at least one must remain non-empty or mstrError is set and
        ' False returned.
        If Not Trim(strDadDir) = strDadDir Then strDadDir = Trim(strDadDir)
        If Not Trim(strWebDir) = strWebDir Then strWebDir = Trim(strWebDir)

        If strDadDir = "" And strWebDir = "" Then
            mstrError = rpLang("CDatClient", 3, 3, 1, False, "", False)
            Exit Function
        End If

        If Not OnLine Then If LoginToServer(blnTreatException) = False Then Exit Function

        objResDom.async = False
        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><request><update-files/></request>")

        objSetNode = objResDom.documentElement.firstChild
        If strWebDir <> "" Then objSetNode.setAttribute("web-dir", strWebDir)
        If strDadDir <> "" Then objSetNode.setAttribute("dad-dir", strDadDir)

        objSetNode = GetXMLFromServer(objResDom.documentElement, , blnTreatException)
        If objSetNode Is Nothing Then Exit Function
        ' When the server reports status error, the same request is sent once more after a
        ' 5-second wait. A second error puts the reply's detail into mstrError.
        If Not objSetNode.selectSingleNode("update-files[@status='error']") Is Nothing Then
            rpU.WaitFor(5000)
            objSetNode = GetXMLFromServer(objResDom.documentElement, , blnTreatException)
            If objSetNode Is Nothing Then Exit Function
            If Not objSetNode.selectSingleNode("update-files[@status='error']") Is Nothing Then
                mstrError = rpLang("CDatClient", 3, 5, 1, False, "", False) & vbCrLf & rpU.GetChildNdAttr(objSetNode, "update-files", "detail")
                Exit Function
            End If
        End If
        SendFilesUpdate = True
    End Function

    ''' <summary>
    ''' Every request passes through here. It wraps the element in a request root, adds the session,
    ''' posts it according to FxnServerType, parses the reply into objResDom, renews the session
    ''' once if the server reports it lost, checks for server errors and returns the reply root.
    ''' </summary>
    Public Function GetXMLFromServer(ByRef objReqNd As MSXML2.IXMLDOMElement, Optional ByRef strSaveErrorPath As String = "", Optional ByRef blnTreatException As Boolean = False, Optional ByRef blnAlertError As Boolean = False, Optional ByRef blnLoginRecurs As Boolean = False, Optional ByRef objResDom As MSXML2.DOMDocument60 = Nothing, Optional ByVal blnSetXmlPrefix As Boolean = False, Optional ByVal strSoapGate As String = "") As MSXML2.IXMLDOMElement

        If objResDom Is Nothing Then objResDom = New MSXML2.DOMDocument60

        Dim objErrNd As MSXML2.IXMLDOMElement
        ' Target path below the server address. Without a SOAP gate it is "solve", otherwise
        ' "soap/" plus the gate name.
        Dim strSolve As String = IIf(strSoapGate = "", "solve", "soap/" & strSoapGate)
        Dim blnIsLoginEnvelope As Boolean = False

        mstrError = ""
        objResDom.async = False
        objResDom.setProperty("SelectionLanguage", "XPath")
        If blnTreatException Then On Error GoTo L3

        mstrLastRespStatus = ""
        mintLastRespStatus = 0

        ' A root named like mstrLoginEnvelope, other than "request", that has a login child is a
        ' login envelope. It stays unwrapped, and so do SOAP gate requests.
        If objReqNd.nodeName = mstrLoginEnvelope And Not objReqNd.nodeName = "request" Then blnIsLoginEnvelope = IIf(Not objReqNd.selectSingleNode("login") Is Nothing, True, False)
        ' Any other non-request root is deep-copied into a new request document. From here on
        ' objReqNd refers to that copy, and the caller's element is left unchanged.
        If Not objReqNd.nodeName = "request" And Not blnIsLoginEnvelope And strSoapGate = "" Then objReqNd = SetRequestAsRootOf(objReqNd)

        If Not mstrSessionId = "" And Not mstrSessionId Is Nothing And strSoapGate = "" Then objReqNd.setAttribute("session", mstrSessionId)

        Select Case FxnServerType
            Case glbFxnClient
                If mblnEntered = False Then Err.Raise(55, , rpLang("CDatClient", 1, 11, 1, False, "", False) & FxnServerAddress & rpLang("CDatClient", 1, 11, 2, False, "", False))
                ' Client mode posts to solve.asp and skips the status check that the other branch
                ' makes.
                mobjXhttp.open("POST", FxnServerAddress & "/solve.asp", False, mobjLogDlg.LogName, mobjLogDlg.LogPassword)
                mobjXhttp.setRequestHeader("Content-Type", "text/xml")
                mobjXhttp.send(objReqNd.xml)
            Case glbFxnMarshaller, glbFxnServer

                ' In server mode the credentials also go into the request body. They are added
                ' before the emptiness check, so a failed check still leaves them on the request
                ' element.
                If FxnServerType = glbFxnServer Then
                    '- pro metodu POST je nutná autentifikace uživatele v rámci obsahu
                    objReqNd.setAttribute("usr", mobjLogDlg.LogName)
                    objReqNd.setAttribute("psw", mobjLogDlg.LogPassword)
                    If mobjLogDlg.LogName = "" Or mobjLogDlg.LogPassword = "" Then Err.Raise(55, , rpLang("CDatClient", 2, 1, 1, False, "", False))

                End If

                Dim intTryCount As Short = 1
                ' A 408 reply is sent again. The counter starts at 1 and the loop stops once it
                ' passes 10, so at most 10 sends are made and a tenth 408 falls through to the
                ' status check.
                Do
                    mobjXhttp.open("POST", FxnServerAddress & "/" & strSolve, False, mobjLogDlg.LogName, mobjLogDlg.LogPassword)
                    mobjXhttp.setRequestHeader("Content-Type", "text/xml")
                    mobjXhttp.send(objReqNd.xml)
                    mintLastRespStatus = mobjXhttp.status
                    mstrLastRespStatus = mobjXhttp.statusText
                    If mintLastRespStatus <> 408 Then Exit Do
                    intTryCount += 1
                Loop While Not intTryCount > 10

                ' Any final status other than 200 raises. The message includes the first 3000
                ' characters of the request XML.
                If mintLastRespStatus <> 200 Then _
                Err.Raise(55, , rpLang("CDatClient", 2, 2, 1, False, "", False) & mintLastRespStatus & rpLang("CDatClient", 2, 2, 2, False, "", False) & mstrLastRespStatus & vbCrLf & vbCrLf & rpLang("CDatClient", 2, 2, 3, False, "", False) & vbCrLf & Left(objReqNd.xml, 3000))
            Case Else
                Err.Raise(55, , rpLang("CDatClient", 2, 3, 1, False, "", False))
        End Select

        If blnTreatException Then On Error GoTo L3
        ' With blnSetXmlPrefix an XML declaration is placed in front of the reply text before
        ' parsing.
        objResDom.loadXML(IIf(blnSetXmlPrefix, "<?xml version='1.0' encoding='utf-8'?>", "") & mobjXhttp.responseText)

        ' A reply that is not well-formed XML raises with the parser's reason, line, position and
        ' the first 1000 characters of the reply.
        If objResDom.parseError.errorCode <> 0 Then _
            Err.Raise(0, , rpLang("CDatClient", 2, 4, 1, False, "", False) & objReqNd.nodeName & rpLang("CDatClient", 2, 4, 2, False, "", False) & vbCrLf & rpLang("CDatClient", 2, 4, 3, False, "", False) & objResDom.parseError.reason & " " & vbCrLf &
                                rpLang("CDatClient", 2, 4, 4, False, "", False) & objResDom.parseError.line & rpLang("CDatClient", 2, 4, 5, False, "", False) & objResDom.parseError.linepos & vbCrLf &
                                vbCrLf & "Response text:   " & vbCrLf & Left(mobjXhttp.responseText, 1000))
        If IsDBNull(objResDom.documentElement) Then _
                                    Err.Raise(55, , rpLang("CDatClient", 2, 5, 1, False, "", False) & vbCrLf & vbCrLf & rpLang("CDatClient", 2, 5, 2, False, "", False) & vbCrLf & Left(mobjXhttp.responseText, 1000))


        ' A session of "terminated" or "unspecified" triggers one login and one resend with
        ' blnLoginRecurs True. If the resend reports the same again, it raises instead of looping.
        Select Case GetXmlAttr(objResDom.documentElement, "session")
            Case "terminated", "unspecified" 'obnova spojení
                If blnLoginRecurs Then Err.Raise(55, , rpLang("CDatClient", 2, 6, 1, False, "", False))
                If LoginToServer(blnTreatException) = False Then Err.Raise(55, , rpLang("CDatClient", 2, 7, 1, False, "", False) & objReqNd.nodeName & rpLang("CDatClient", 2, 7, 2, False, "", False))
                Return GetXMLFromServer(objReqNd, strSaveErrorPath, blnTreatException, blnAlertError, True)
        End Select

        ' A reply root with no children counts as failure.
        If objResDom.documentElement.childNodes.length = 0 Then _
        Err.Raise(55, , rpLang("CDatClient", 2, 8, 1, False, "", False) & objReqNd.nodeName & rpLang("CDatClient", 2, 8, 2, False, "", False) & vbCrLf & vbCrLf & rpLang("CDatClient", 2, 8, 3, False, "", False) & vbCrLf & Left(mobjXhttp.responseText, 1000))
        ' In client mode the reply root must have type "ok". Otherwise the error child, or the
        ' root's detail attribute when there is none, becomes the message.
        If FxnServerType = glbFxnClient Then
            If LCase(objResDom.documentElement.getAttribute("type")) <> "ok" Then
                If objResDom.selectSingleNode("/response/error") Is Nothing Then _
                    Err.Raise(55, , rpLang("CDatClient", 2, 9, 1, False, "", False) & vbCrLf + objResDom.documentElement.getAttribute("detail"))
                If Not objResDom.selectSingleNode("/response/error") Is Nothing Then _
                    Err.Raise(55, , rpLang("CDatClient", 2, 10, 1, False, "", False) & vbCrLf & objResDom.selectSingleNode("/response/error").xml)
            End If
        Else
            ' In the other modes only a /response/error element counts as failure, and its number
            ' and detail build the message.
            objErrNd = objResDom.selectSingleNode("/response/error")
            If Not objErrNd Is Nothing Then _
                Err.Raise(55, , rpLang("CDatClient", 2, 11, 1, False, "", False) + objErrNd.getAttribute("number") + "." + vbCrLf + vbCrLf + rpLang("CDatClient", 2, 11, 2, False, "", False) + vbCrLf + objErrNd.getAttribute("detail"))
        End If

        GetXMLFromServer = objResDom.documentElement

        If blnTreatException Then On Error GoTo 0
        Exit Function

' Error path: returns Nothing, optionally saves the request document to strSaveErrorPath, and
' keeps an mstrError already set by a nested call before appending the path note.
L3:
        GetXMLFromServer = Nothing
        If strSaveErrorPath <> "" Then objReqNd.ownerDocument.save(strSaveErrorPath)
        If mstrError = "" Then mstrError = Err.Description
        mstrError = mstrError & IIf(strSaveErrorPath <> "", rpLang("CDatClient", 2, 12, 1, False, "", False) & strSaveErrorPath, "")
        If blnAlertError Then MsgBox(mstrError, , "alvaro client")
    End Function

    ''' <summary>
    ''' Deep-copies the element under the root of a new request document and returns that root. The
    ''' original node stays in its own document.
    ''' </summary>
    Private Function SetRequestAsRootOf(ByRef objReqElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        Dim objNewDom As New MSXML2.DOMDocument60

        objNewDom.async = False
        objNewDom.setProperty("SelectionLanguage", "XPath")
        objNewDom.loadXML("<?xml version='1.0' encoding='utf-8'?><request/>")
        objNewDom.documentElement.appendChild(objReqElm.cloneNode(True))
        SetRequestAsRootOf = objNewDom.documentElement
    End Function

    ''' <summary>
    ''' Logs in only when the server answers the ping and socket test. It then picks the HTTP or XML
    ''' login by server type and stores the result in mblnEntered.
    ''' </summary>
    Public Function LoginToServer(Optional ByRef blnTreatException As Boolean = False) As Boolean
        Dim blnRes As Boolean

        mstrError = ""
        If SrvPingAndSocketTest(2500) = False Then Exit Function
        ' With EnforcePassword, cancelling the dialog ends the login with False before any request
        ' is sent.
        If EnforcePassword Then
            If ServePasswordInput(False) = False Then Exit Function
        End If

        If blnTreatException Then On Error GoTo L2
        Select Case FxnServerType
            Case glbFxnClient
                LoginToServer = HTTPAlvaroLogin(0, blnTreatException)
                mblnEntered = LoginToServer
            Case glbFxnMarshaller, glbFxnServer
                LoginToServer = XMLAlvaroLogin(0, blnTreatException)
                mblnEntered = LoginToServer
            Case Else
                Err.Raise(200, "LoginToServer", rpLang("CDatClient", 3, 1, 1, False, "", False))
        End Select

        ' On a caught error mblnEntered keeps its previous value.
        Exit Function
L2:
        mstrError = Err.Description
        On Error GoTo 0

    End Function


    ''' <summary>
    ''' Posts an empty request to the base address with the dialog credentials and treats the
    ''' response text as logged in when it contains a tab followed by "stUser = ".
    ''' </summary>
    Private Function HTTPAlvaroLogin(Optional ByRef intCounter As Short = 0, Optional ByRef blnTreatException As Boolean = False) As Boolean
        Dim lngStrPos As Integer
        Dim strResponseString As String


        ' From the second attempt on, the dialog is forced to show, with a warning.
        If EnforcePassword Then If ServePasswordInput(intCounter > 0, intCounter > 0) = False Then Exit Function
        If blnTreatException Then On Error GoTo L0

        mobjXhttp.open("POST", FxnServerAddress, False, mobjLogDlg.LogName, mobjLogDlg.LogPassword)
        mobjXhttp.setRequestHeader("Content-Type", "text/xml")
        mobjXhttp.send()
        strResponseString = mobjXhttp.responseText

        lngStrPos = InStr(1, strResponseString, vbTab & "stUser = ", CompareMethod.Text)
        If lngStrPos > 0 Then
            ' The marker is 10 characters long. Starting at +11 and shortening by one drops the
            ' character on each side of the value. For a line holding the marker followed by "123"
            ' in quotes and then CRLF at p+15, the length is (p+15)-(p+12)=3 and Mid returns 123.
            mstrUserNo = Mid(strResponseString, lngStrPos + 11, InStr(lngStrPos + 1, strResponseString, vbCrLf, CompareMethod.Text) - (lngStrPos + 12))
        Else
            ' With EnforcePassword it retries with a higher counter until the marker appears or
            ' the dialog is cancelled. Without it, a missing marker just returns False.
            If EnforcePassword Then Return HTTPAlvaroLogin(intCounter + 1, blnTreatException)
            Exit Function
        End If

        HTTPAlvaroLogin = True

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' XML login in two requests: a login request to obtain the session id, then get-user to fetch
    ''' the user details. Counters 0 to 5 allow six attempts before it gives up.
    ''' </summary>
    Private Function XMLAlvaroLogin(Optional ByRef intCounter As Short = 0, Optional ByRef blnTreatException As Boolean = False) As Boolean
        Dim objResDom As New MSXML2.DOMDocument60
        Dim objRespElm As MSXML2.IXMLDOMElement
        Dim lngUserNo As Integer

        ' Nothing assigned to a Boolean is False.
        XMLAlvaroLogin = Nothing
        If intCounter > 5 Then Exit Function
        objResDom.async = False


        ' In server mode the dialog is shown even when EnforcePassword is off, because the
        ' credentials are needed in the request body.
        If EnforcePassword Or FxnServerType = glbFxnServer Then If ServePasswordInput(intCounter > 0, intCounter > 0) = False Then Exit Function
        If blnTreatException Then On Error GoTo L0

        ' The root is "request" or "basic-auth" depending on FxnCombinatedAuth. With "basic-auth",
        ' GetXMLFromServer sends it unwrapped.
        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><" & mstrLoginEnvelope & "><login/></" & mstrLoginEnvelope & ">")
        If FxnServerType = glbFxnServer Then
            objResDom.documentElement.setAttribute("nme", mobjLogDlg.LogName)
            objResDom.documentElement.setAttribute("psw", mobjLogDlg.LogPassword)
        End If
        objRespElm = GetXMLFromServer(objResDom.documentElement, , blnTreatException)

        If blnTreatException Then On Error GoTo L0

        If objRespElm Is Nothing Then
            If EnforcePassword Then Return XMLAlvaroLogin(intCounter + 1, blnTreatException)
            Exit Function
        End If

        ' Succeeds only when the login child has type ok and a non-empty session.
        objRespElm = objRespElm.selectSingleNode("login[@type='ok' and @session!='']")
        If objRespElm Is Nothing Then
            If EnforcePassword Then Return XMLAlvaroLogin(intCounter + 1, blnTreatException)
            Exit Function
        End If

        ' Stored before the next request, so GetXMLFromServer adds it to the get-user call.
        mstrSessionId = objRespElm.getAttribute("session")

        objResDom.loadXML("<?xml version='1.0' encoding='utf-8'?><request><get-user/></request>")
        If FxnServerType = glbFxnServer Then
            objResDom.documentElement.setAttribute("nme", mobjLogDlg.LogName)
            objResDom.documentElement.setAttribute("psw", mobjLogDlg.LogPassword)
        End If
        ' Exception treatment is forced on here, so a failed get-user returns Nothing and leads to
        ' a retry or False instead of an exception.
        objRespElm = GetXMLFromServer(objResDom.documentElement, , True)

        If blnTreatException Then On Error GoTo L0

        If objRespElm Is Nothing Then
            If EnforcePassword Then Return XMLAlvaroLogin(intCounter + 1, blnTreatException)
            Exit Function
        End If

        mobjUserElem = objRespElm.selectSingleNode("//user-details")
        If Not mobjUserElem Is Nothing Then
            If Not IsDBNull(mobjUserElem.getAttribute("id")) Then
                ' The "0" prefix makes an empty id convert to 0. Only a positive id counts as a
                ' successful login.
                lngUserNo = CInt("0" & mobjUserElem.getAttribute("id"))
                If lngUserNo > 0 Then
                    mstrUserNo = lngUserNo
                    XMLAlvaroLogin = True
                End If
            End If
        End If

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0
    End Function

    ''' <summary>
    ''' Shows the login dialog only when the address changed, a new input is forced, or the stored
    ''' name or password is empty. Otherwise the stored credentials are accepted as they are.
    ''' </summary>
    Private Function ServePasswordInput(Optional ByRef blnNotRespectOlder As Boolean = False, Optional ByRef blnVarning As Boolean = False) As Boolean
        If FxnServerAddress <> mobjLogDlg.SrvAdddress Or _
            blnNotRespectOlder Or _
            mobjLogDlg.LogName = "" Or _
            mobjLogDlg.LogPassword = "" Then
            mobjLogDlg.SrvAdddress = FxnServerAddress
            ' The warning label is filled only when blnVarning is set, which is what callers do on
            ' retries.
            mobjLogDlg.VarningLbl = IIf(blnVarning, rpLang("CDatClient", 3, 2, 1, False, "", False), "")
            mobjLogDlg.ShowDialog()
            If mobjLogDlg.DialogResult <> DialogResult.OK Then Exit Function
            ' An address changed in the dialog replaces the current one. It goes through the
            ' property setter, which strips a trailing slash.
            If FxnServerAddress <> mobjLogDlg.SrvAdddress And mobjLogDlg.SrvAdddress <> "" Then FxnServerAddress = mobjLogDlg.SrvAdddress
        End If
        ServePasswordInput = True

    End Function

    Public ReadOnly Property OnLine() As Boolean
        Get
            ' Online means both logged in and reachable at the last test.
            OnLine = mblnEntered And mblnRunning
        End Get
    End Property

    Public ReadOnly Property Running() As Boolean
        Get
            Running = mblnRunning
        End Get
    End Property

    Public ReadOnly Property Entered() As Boolean
        Get
            Entered = mblnEntered
        End Get
    End Property

    '- jde o puvodni xhttp objekt, napr. kvuli kontrole vysledku a statusu posledniho http requestu 
    Public ReadOnly Property XHttp() As MSXML2.XMLHTTP60
        Get
            XHttp = mobjXhttp

        End Get
    End Property

    'kod uzivatele, za ktereho je general klient prihlasen
    Public ReadOnly Property UserNo() As String
        Get
            UserNo = mstrUserNo
        End Get
    End Property

    Public ReadOnly Property UserWholeName() As String
        Get
            UserWholeName = GetXmlAttr(UserInfoElem, "name")
        End Get
    End Property

    Public ReadOnly Property UserLoginName() As String
        Get
            UserLoginName = GetXmlAttr(UserInfoElem, "userid")
        End Get
    End Property

    Public ReadOnly Property UserEMailAddress() As String
        Get
            UserEMailAddress = GetXmlAttr(UserInfoElem, "email")
        End Get
    End Property

    Public ReadOnly Property UserRImport() As Boolean
        Get
            ' Users with the r_admin attribute set to "true" get import rights even without
            ' r_import.
            UserRImport = IIf(GetXmlAttr(UserInfoElem, "r_import") = "true", True, False)
            If UserRImport = False Then If GetXmlAttr(UserInfoElem, "r_admin") = "true" Then UserRImport = True
        End Get
    End Property

    Public ReadOnly Property UserRExport() As Boolean
        Get
            ' The same admin override applies to export rights.
            UserRExport = IIf(GetXmlAttr(UserInfoElem, "r_export") = "true", True, False)
            If UserRExport = False Then If GetXmlAttr(UserInfoElem, "r_admin") = "true" Then UserRExport = True
        End Get
    End Property


    Public ReadOnly Property UserRoleId() As String
        Get
            UserRoleId = GetXmlAttr(UserInfoElem, "role")
        End Get
    End Property
    Public ReadOnly Property UserIsAdmin() As Boolean
        Get
            UserIsAdmin = GetXmlAttr(UserInfoElem, "r_admin") = "true"
        End Get
    End Property

    Public ReadOnly Property UserRoleSFolder() As String
        Get
            ' Pads the role id to 8 characters with an "R" and zeros. For example role "12" gives
            ' "R00000" & "12" = "R0000012", and an empty role gives "R0000000". A role longer than
            ' 8 characters makes the Left length negative, which Left rejects with an exception.
            UserRoleSFolder = Left("R0000000", 8 - Len(UserRoleId)) & UserRoleId
        End Get
    End Property

    ''' <summary>
    ''' Returns the cached user element, loading it on first use when logged in. Before login it
    ''' returns Nothing, and GetXmlAttr turns that into "" for the User* properties.
    ''' </summary>
    Public ReadOnly Property UserInfoElem() As MSXML2.IXMLDOMElement
        Get
            Dim objResDom As New MSXML2.DOMDocument60

            UserInfoElem = Nothing
            If mobjUserElem Is Nothing Then
                If mblnEntered = False Then Exit Property
                objResDom.loadXML("<request><get-user id='" & UserNo & "'/></request>")
                ' Exception treatment is on, so a failure returns Nothing. The attribute check
                ' below then gives "" and clears the cache, and the next read tries again.
                mobjUserElem = GetXMLFromServer(objResDom.documentElement, , True)
                If LCase(GetXmlAttr(mobjUserElem, "type")) <> "ok" Then mobjUserElem = Nothing
            End If
            UserInfoElem = mobjUserElem
        End Get
    End Property

    Public ReadOnly Property LastRespStatus() As String
        Get
            LastRespStatus = mstrLastRespStatus
        End Get
    End Property

    Public ReadOnly Property LastRespStatusNo() As Short
        Get
            LastRespStatusNo = mintLastRespStatus
        End Get
    End Property

    Public ReadOnly Property ResponseText() As String
        Get
            ' Read from the shared XMLHTTP object, so it reflects the most recent request made by
            ' any method.
            ResponseText = mobjXhttp.responseText
        End Get
    End Property

    Public ReadOnly Property sError() As String
        Get
            sError = mstrError
        End Get
    End Property

    ''' <summary>
    ''' Resets only local state and aborts any request pending on the shared XMLHTTP object. No
    ''' logoff request is sent to the server.
    ''' </summary>
    Public Function LogoffServer(Optional ByRef blnTreatException As Boolean = False) As Boolean

        mstrError = ""
        If blnTreatException Then On Error GoTo L0

        mblnEntered = False
        mblnRunning = False
        mobjUserElem = Nothing

        mobjXhttp.abort()

        If blnTreatException Then On Error GoTo 0
        Exit Function
L0:
        mstrError = Err.Description
        On Error GoTo 0

    End Function

    ''' <summary>
    ''' Returns "" rather than raising when the node is Nothing, is not an element, or lacks the
    ''' attribute. Callers rely on this to read optional attributes without checks.
    ''' </summary>
    Public Function GetXmlAttr(ByRef objNode As MSXML2.IXMLDOMElement, ByRef strAttrName As String) As String
        Dim objDomNode As MSXML2.IXMLDOMNode
        GetXmlAttr = ""

        If objNode Is Nothing Then
            Exit Function
        Else
            If IsDBNull(objNode) Then Exit Function
            If Not objNode.nodeType = MSXML2.DOMNodeType.NODE_ELEMENT Then Exit Function
            ' getAttributeNode is used so that a missing attribute comes back as Nothing instead
            ' of a null value.
            objDomNode = objNode.getAttributeNode(strAttrName)
            If objDomNode Is Nothing Then Exit Function
            If IsDBNull(objDomNode) Then Exit Function
            GetXmlAttr = objDomNode.text
        End If

    End Function

End Class
