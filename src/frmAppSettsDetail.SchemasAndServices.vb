' Imports schema and web-service definitions into the settings of the application this form is
' editing, using the form's ApplicationName and ApplicationFolder as shared state. A schema file
' is checked by SolveXsdFileName, copied into the application folder under a chosen name and
' optionally registered. WSDL, XML protocol and JSON WSP files each follow the same path: pick a
' file, load and validate it, build and save a protocol and any extracted schema, register the
' service in rpSettings.AppSettings, and refresh the lists on the form. Every handler stops at the
' first failure after showing a message. Option Compare Text makes all string comparisons here
' case-insensitive.
Option Compare Text
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports MSForms = System.Windows.Forms
Imports MSXML2
Imports System.Xml
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Xml.XPath


Partial Friend Class frmAppSettsDetail
    Inherits System.Windows.Forms.Form


#Region "--- Sub for updating app schemas ---"

    ''' <summary>
    ''' Returns the name of the XSD as stored in the application folder, or "" when the document is
    ''' not an XSD, the user cancels, or saving fails, so callers treat "" as failure. When
    ''' blnAddFileToSettings is set, the returned file is also registered as an application schema
    ''' under strTypeName.
    ''' </summary>
    Private Function SolveXsdFileName(ByRef objSchema As CdatXML, Optional ByVal blnAddFileToSettings As Boolean = False, Optional ByVal strTypeName As String = "") As String

        SolveXsdFileName = ""

        ' Only XSD-rooted documents are accepted, and a WSDL root gets its own message because
        ' WSDL goes through the service import instead.
        If objSchema.DocumentElement.namespaceURI <> rpData.NsXsd Then
            If objSchema.DocumentElement.namespaceURI = rpData.NsWsdl Then
                MsgBox(rpLang("frmAppSettsDetail", 1, 5, 2, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Else
                MsgBox(rpLang("frmAppSettsDetail", 1, 5, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            End If
            Exit Function
        End If


        ' A copy is saved when the schema lives outside the application folder or has never had a
        ' file name; a named schema already in the folder keeps its name unchanged.
        If (objSchema.Folder <> ApplicationFolder) Or (objSchema.FileName = "") Then
            SolveXsdFileName = objSchema.FileName
            If SolveXsdFileName = "" Then
                ' The default name comes from the name attribute of the first named element child
                ' of the root, so a root containing an element named "order" suggests "order".
                SolveXsdFileName = rpU.GetChildNdAttr(objSchema.DocumentElement, "*[local-name()='element' and @name]", "name")
            End If

            SolveXsdFileName = InputBox(rpLang("frmAppSettsDetail", 1, 8, 1, False, "", False), rpData.Caption, SolveXsdFileName)
            If SolveXsdFileName = "" Then Exit Function
            ' The extension test ignores case, so "Order.XSD" is kept as typed, while "order" or
            ' "a.xs" get ".xsd" added, giving "order.xsd" or "a.xs.xsd".
            If LCase(Strings.Right(SolveXsdFileName, 4)) <> ".xsd" _
            Then SolveXsdFileName = SolveXsdFileName & ".xsd"

            If Not objSchema.Save("input-app-schema", ApplicationName, "", 0, SolveXsdFileName, False) _
            Then
                MsgBox(rpLang("frmAppSettsDetail", 1, 9, 1, False, "", False) _
                        & SolveXsdFileName _
                        & " (" & objSchema.RpError.Description & ")" _
                        , MsgBoxStyle.OkOnly, rpData.Caption)
                ' Clearing the result makes the caller see this as a failure even though the user
                ' had entered a name.
                SolveXsdFileName = ""
                Exit Function
            End If
        Else
            SolveXsdFileName = objSchema.FileName
        End If

        ' Registration happens only after a usable file name is known.
        If (SolveXsdFileName <> "") And blnAddFileToSettings Then
            If strTypeName = "" _
            Then strTypeName = rpU.GetChildNdAttr(objSchema.DocumentElement, "*[local-name()='element' and @name]", "name")
            rpSettings.AppSettings.SetAppSchema(ApplicationName, SolveXsdFileName, False, False, False, strTypeName, strTypeName)
        End If

    End Function

#End Region


#Region "--- Sub for updating app services ---"

    ''' <summary>
    ''' Imports a WSDL file by letting the parser harvest its schemas and build a service protocol
    ''' in the target folder. strDefaultRef seeds the file chooser. On a load failure the user may
    ''' retry, which calls this sub again with the failed path as the new default, so each retry
    ''' nests one level deeper.
    ''' </summary>
    Private Sub ReadWsdlAndGetXsd(Optional strDefaultRef As String = "")

        Dim objSch As New CblvWsdlParser
        Dim objXSD As New CdatXML
        Dim strSchFileName As String
        Dim blnCustomerProto As Boolean = False
        Dim blnUrlNotNsOk As Boolean = False
        Dim strUrlNotNsMsg As String = ""
        ' The folder "___" is used when the WSDL is treated as a customer protocol; otherwise it
        ' is replaced by the application name below.
        Dim strSchFolder As String = "___"
        Dim strWsdlFilePath As String = frmMain.ChooseFile(rpLang("frmAppSettsDetail", 4, 5, 1, False, "", False), strDefaultRef, "", rpLang("frmAppSettsDetail", 4, 5, 2, False, "", False) & "|*.wsdl;*.wsd|" & rpLang("frmAppSettsDetail", 4, 5, 3, False, "", False) & "(*.*)|*.*", False)

        If strWsdlFilePath = "" Then Exit Sub
        If Not objSch.Load(strWsdlFilePath) Then
            If MsgBox(rpLang("frmAppSettsDetail", 4, 6, 1, False, "", False) & objSch.sError & vbCrLf & vbCrLf & rpLang("frmAppSettsDetail", 4, 6, 2, False, "", False) _
                        , MsgBoxStyle.YesNo, Nothing) = MsgBoxResult.Yes _
            Then Call ReadWsdlAndGetXsd(strWsdlFilePath)
            Exit Sub
        End If

        ' A target namespace starting with the customer web URI followed by "ws/" lets the user
        ' choose customer handling; answering No falls back to the application path.
        If rpU.StartsWith(objSch.TargetNsUri, rpSettings.AppSettings.BasicCustomerWebURI & "ws/") Then
            blnCustomerProto = (MsgBox(rpLang("frmAppSettsDetail", 4, 7, 1, False, "", False), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes)
        End If

        ' An application must be selected only for the non-customer path.
        If (Not blnCustomerProto) And (ApplicationName = "") Then
            MsgBox(rpLang("frmAppSettsDetail", 4, 8, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        If Not blnCustomerProto Then
            strSchFolder = ApplicationName
        Else
            strSchFolder = "___"
        End If

        If Not blnCustomerProto Then

            ' Slashes are normalised so the last path segment can be found, and the appended "."
            ' ensures a name without an extension still yields a base name, so "Orders" suggests
            ' "Orders.xsd".
            strSchFileName = rpU.SubstrBefore(rpU.SubstrAfterLast(Replace(strWsdlFilePath, "/", "\"), "\") & ".", ".") & ".xsd"
            Do Until strSchFileName = ""
                strSchFileName = InputBox(rpLang("frmAppSettsDetail", 4, 9, 1, False, "", False), rpData.Caption, strSchFileName)
                If strSchFileName = "" Then Exit Sub
                ' objXSD is set up for the candidate name so that ExistSavedVersionOfFile can test
                ' for an existing file before anything is written.
                Call objXSD.SetAsNew("input-app-schema", strSchFolder, "", 0, strSchFileName, False)
                If objXSD.ExistSavedVersionOfFile Then
                    If MsgBox(rpLang("frmAppSettsDetail", 4, 10, 1, False, "", False) _
                                & strSchFileName & rpLang("frmAppSettsDetail", 4, 10, 2, False, "", False) _
                                & strSchFolder & rpLang("frmAppSettsDetail", 4, 10, 3, False, "", False) _
                            , MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes _
                    Then strSchFileName = ""
                Else
                    strSchFileName = ""
                End If
            Loop

            ' Only the chosen name and folder are passed to the parser, which writes the schema
            ' itself.
            objSch.XsdFileName = objXSD.FileName
            objSch.XsdFolder = objXSD.Folder
            objXSD = Nothing

        End If

        ' A harvesting failure is not fatal. Its error text is kept for display if building the
        ' protocol also fails, and the flag selects which variant of the success message is shown.
        blnUrlNotNsOk = Not (objSch.HarwestSchemasCopy(strSchFolder, True, True, False))
        If blnUrlNotNsOk Then strUrlNotNsMsg = objSch.sError

        If Not objSch.MakeQuavarelWsProtocol(strSchFolder) Then
            MsgBox(strUrlNotNsMsg _
                    & IIf(strUrlNotNsMsg = "", "", vbCrLf) _
                    & objSch.sError _
                    , MsgBoxStyle.OkOnly, rpData.Caption)
        Else

            ' Customer protocols are built in the "___" folder and are not registered as a service
            ' of the current application.
            If Not blnCustomerProto Then rpSettings.AppSettings.SetAppService(ApplicationName, objSch.ServiceName, False)

            MsgBox(rpLang("frmAppSettsDetail", 5, 1, 1, False, "", False) _
                    & IIf(blnUrlNotNsOk, rpLang("frmAppSettsDetail", 5, 1, 2, False, "", False), rpLang("frmAppSettsDetail", 5, 1, 3, False, "", False)) _
                    , MsgBoxStyle.OkOnly, rpData.Caption)
            Call RefreshAppServices("", False)
            Call RefreshAppSchemas("", False)
        End If

    End Sub
    ''' <summary>
    ''' Imports an XML service protocol whose root must be service-protocol in the NsActProtD
    ''' namespace. Mismatched application names or an already registered service need the user's
    ''' confirmation. The protocol is then stored under the service name, saved and registered.
    ''' </summary>
    Private Sub ReadQuavarelProtocol(Optional ByVal strDefaultRef As String = "")

        Dim objProto As New DOMDocument60
        Dim xmlSvc As New CdatXML
        Dim xmlTypes As New CdatXML
        Dim strServiceName As String
        Dim strApplicationName As String
        Dim strProtoFilePath As String
        If ApplicationName = "" Then
            MsgBox(rpLang("frmAppSettsDetail", 1, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
        strProtoFilePath = frmMain.ChooseFile(rpLang("frmAppSettsDetail", 1, 3, 1, False, "", False), ApplicationFolder, "", "alvaro XML protocol|*.xml", False)
        If strProtoFilePath = "" Then Exit Sub
        Try
            ' Turning a load failure into an exception routes the parser's reason through the same
            ' Catch message as any other error in this block.
            If Not objProto.load(strProtoFilePath) _
            Then Throw New Exception(objProto.parseError.reason)
            ' Binding the pd prefix is required for the XPath below to match the
            ' namespace-qualified root.
            objProto.setProperty("SelectionNamespaces", "xmlns:pd='" & rpData.NsActProtD & "'")
            If objProto.selectSingleNode("/pd:service-protocol") Is Nothing Then
                MsgBox(rpLang("frmAppSettsDetail", 6, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Sub
            End If
            strApplicationName = rpU.GetAttribute(objProto.documentElement, "application-name")
            ' Because comparison ignores case, names differing only in case count as equal and are
            ' not rewritten.
            If ApplicationName <> strApplicationName Then
                If MsgBox(rpLang("frmAppSettsDetail", 6, 2, 1, False, "", False) _
                            & strApplicationName _
                            & rpLang("frmAppSettsDetail", 6, 2, 2, False, "", False) _
                            & ApplicationName _
                            & rpLang("frmAppSettsDetail", 6, 2, 3, False, "", False) _
                        , MsgBoxStyle.OkCancel, rpData.Caption) <> MsgBoxResult.Ok _
                Then Exit Sub
                ' The loaded DOM is changed before it is copied into xmlSvc, so the stored
                ' protocol carries the current application name.
                Call rpU.SetAttribute(objProto.documentElement, "application-name", ApplicationName, "")
            End If
            strServiceName = rpU.GetAttribute(objProto.documentElement, "service-name")
            If rpSettings.AppSettings.HasAppServiceRegistration(ApplicationName, strServiceName) _
            Then
                If MsgBox(rpLang("frmAppSettsDetail", 6, 4, 1, False, "", False) _
                        & strServiceName _
                        & rpLang("frmAppSettsDetail", 6, 4, 2, False, "", False) _
                        , MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes _
                Then Exit Sub
            End If
        Catch exErr As Exception
            MsgBox(rpLang("frmAppSettsDetail", 6, 3, 1, False, "", False) & " " & exErr.ToString, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End Try

        ' Reached only when every check in the Try passed, since each refusal or error leaves the
        ' sub early.
        rpSettings.AppSettings.ConsolidNSsInProtocol(objProto)
        If Not xmlSvc.SetContent(objProto, "prot-ws-protocol", ApplicationName, "", 0, strServiceName, False) Then
            MsgBox(rpLang("frmAppSettsDetail", 6, 3, 1, False, "", False) _
                    & vbCrLf & vbCrLf _
                    & xmlSvc.RpError.Description _
                    , MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
        ' Empty arguments leave the save to the type, folder and name already set by SetContent.
        If Not xmlSvc.Save("", "", "", 0, "", False) _
        Then
            MsgBox(rpLang("frmAppSettsDetail", 6, 5, 1, False, "", False) _
                        & vbCrLf & vbCrLf _
                        & xmlSvc.RpError.Description _
                    , MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If


        ' Passes True here, whereas the WSDL and JSON imports pass False when registering their
        ' services.
        rpSettings.AppSettings.SetAppService(ApplicationName, strServiceName, True)

        MsgBox(rpLang("frmAppSettsDetail", 6, 6, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
        Call RefreshAppServices("", False)


    End Sub

    ''' <summary>
    ''' Imports a JSON web-service protocol file. The JSON is parsed into an XML DOM, the
    ''' "syst-get-prot-by-jwsp-temp" document is applied to it as a transform to build the service
    ''' protocol, and any schema element in the result is split into a separate types XSD. Both
    ''' files are then saved and the service registered.
    ''' </summary>
    Private Sub ReadJWspAndGetXsd(Optional strDefaultRef As String = "")

        Dim objJSCH As New CblvJsonParser
        Dim objProto As MSXML2.IXMLDOMElement
        Dim objJwsp As MSXML2.DOMDocument60
        Dim xmlSvc As New CdatXML
        Dim txtJwsp As New CdatTXT
        Dim xmlTypes As New CdatXML
        Dim xmlDict As New CdatXML
        Dim strServiceName As String
        Dim strJWspFilePath As String
        If ApplicationName = "" Then
            MsgBox(rpLang("frmAppSettsDetail", 1, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        strJWspFilePath = frmMain.ChooseFile(rpLang("frmAppSettsDetail", 1, 3, 1, False, "", False), _
                                             ApplicationFolder, "", _
                                             "JSON WebServiceProtocol|*.wsp;*.json|(*.*)|*.*", False)
        If strJWspFilePath = "" Then Exit Sub
        If Not txtJwsp.LoadFrom(strJWspFilePath, False) _
        Then
            MsgBox(txtJwsp.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        Try
            ' Parser problems can surface as sError, as an exception or as a Nothing result, and
            ' the last of these ends the import without a message.
            objJwsp = objJSCH.ParseContent(txtJwsp.Content, "wsp")
            If objJSCH.sError <> "" Then
                MsgBox(rpLang("frmAppSettsDetail", 1, 15, 1, False, "", False) _
                        & " " & objJSCH.sError _
                            , MsgBoxStyle.OkOnly, rpData.Caption)
                Exit Sub
            End If
            If objJwsp Is Nothing Then
                Exit Sub
            End If
        Catch exErr As Exception
            MsgBox(rpLang("frmAppSettsDetail", 1, 15, 1, False, "", False) _
                    & " " & exErr.ToString _
                        , MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End Try

        ' A file counts as a service description only when root/servicename is non-empty and
        ' root/type equals "jsonwsp/description", compared without regard to case.
        strServiceName = rpU.GetChildNdText(objJwsp.documentElement, "jsn:root/servicename")
        If strServiceName = "" _
            Or rpU.GetChildNdText(objJwsp.documentElement, "jsn:root/type") _
                <> "jsonwsp/description" _
        Then
            MsgBox(rpLang("frmAppSettsDetail", 1, 16, 1, False, "", False) _
                , MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
        If Not xmlSvc.SetAsNew("prot-ws-protocol", ApplicationName, "", 0, strServiceName, False) Then
            MsgBox(rpLang("frmAppSettsDetail", 2, 15, 1, False, "", False) _
                    & " " & xmlSvc.RpError.Description _
                        , MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If
        If Not xmlDict.Load("syst-get-prot-by-jwsp-temp", "", "", 0, "", False, False) _
            Then
            MsgBox(xmlDict.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        ' Quoting the name makes the applicationName parameter a string literal, so an application
        ' "Sales" gives select="'Sales'" rather than a path expression.
        Call rpU.SetAttribute(xmlDict.DocumentElement.selectSingleNode("/*/*[local-name()='param' and @name='applicationName']"), _
                                "select", "'" & ApplicationName & "'", "")

        Try
            ' The transform writes its output directly into xmlSvc's DOM, which SetAsNew prepared
            ' under the service name.
            Call TransformDomToObject(objJwsp, xmlDict.DOM, xmlSvc.DOM)
        Catch exErr As Exception
            MsgBox(rpLang("frmAppSettsDetail", 1, 15, 1, False, "", False) _
                    & " " & exErr.ToString _
                        , MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End Try

        ' Only the first schema child of the protocol root is taken. It goes into a new document
        ' named after the service, so service "orders" produces "orders-types.xsd".
        objProto = xmlSvc.SelectSingleNode("/*/*[local-name()='schema']")
        If Not (objProto Is Nothing) Then
            Call xmlTypes.SetAsNew("input-app-schema", ApplicationName, "", 0, strServiceName & "-types.xsd", False)
            ' objProto keeps the node returned by appendChild, so it stays non-Nothing exactly
            ' when a schema was found; the save at 311 and the message at 320 depend on this.
            objProto = xmlTypes.DOM.appendChild(objProto)
        End If

        If Not xmlSvc.Save("", "", "", 0, "", False) _
        Then
            MsgBox(rpLang("frmAppSettsDetail", 4, 11, 1, False, "", False) _
                        & " " & xmlSvc.RpError.Description _
                   , MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        If Not (objProto Is Nothing) Then
            ' A failed types save is only reported; the service is still registered and the lists
            ' are refreshed.
            If Not xmlTypes.Save("", "", "", 0, "", False) _
            Then
                MsgBox(xmlTypes.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            End If
        End If

        rpSettings.AppSettings.SetAppService(ApplicationName, strServiceName, False)

        MsgBox(rpLang("frmAppSettsDetail", 5, 1, 1, False, "", False) _
                & IIf(objProto Is Nothing, rpLang("frmAppSettsDetail", 5, 1, 2, False, "", False), rpLang("frmAppSettsDetail", 5, 1, 3, False, "", False)) _
                , MsgBoxStyle.OkOnly, rpData.Caption)
        Call RefreshAppServices("", False)
        Call RefreshAppSchemas("", False)
    End Sub

#End Region


#Region "--- Sub pour le type d'actions associées à un noeud ---"

    ''' <summary>
    ''' Registers an XML structure file as an application schema. By default the type name is taken
    ''' from the first structure element in the file, while the stored file name comes from
    ''' SolveQuavarelStructFileName, whose empty result aborts the import.
    ''' </summary>
    Private Sub AddStructureSchema(Optional ByVal strTypeName As String = "", Optional ByVal strFileName As String = "")

        Dim objXsd As New CdatXML
        Dim objNode As IXMLDOMNode
        Dim strSchFilePath As String

        If ApplicationName = "" Then
            MsgBox(rpLang("frmAppSettsDetail", 1, 1, 1, False, "", False), MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        strSchFilePath = frmMain.ChooseFile(rpLang("frmAppSettsDetail", 1, 3, 1, False, "", False), ApplicationFolder, "", "XML structure (FXS)|*.xml;*.fxs", False)
        If strSchFilePath = "" Then Exit Sub
        If Not objXsd.LoadDom(strSchFilePath) _
        Then
            MsgBox(objXsd.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
            Exit Sub
        End If

        ' The first child of document-set qualifies only when it carries the v-of, type-id and
        ' db-tab attributes, and then its node name becomes the default type name.
        objNode = objXsd.SelectSingleNode("/document-set/*[1][@v-of and @type-id and @db-tab]")
        ' A type name supplied by the caller takes precedence over the one found in the file.
        If (strTypeName = "") And (Not (objNode Is Nothing)) Then strTypeName = objNode.nodeName

        strFileName = SolveQuavarelStructFileName(objXsd, False, "")
        If strFileName = "" Then Exit Sub

        ' Both type arguments receive the same name, as SolveXsdFileName also does when it
        ' registers a schema.
        rpSettings.AppSettings.SetAppSchema(ApplicationName, strFileName, False, True, False, strTypeName, strTypeName)
        Call RefreshAppSchemas(strFileName, False)

    End Sub


#End Region

End Class
