' Reads and edits the app-types section of the loaded settings XML in mobjXMLAppSets. In that
' section, application elements hold an application name as their text, and service, protocol,
' schema and type elements refer back to it through an application attribute. Every public member
' except GetAppSchemaNabyByFile first checks mblnLoaded, and each reaches the section through
' AppTypeElem. Query members build XPath strings from the caller's names and return node lists,
' string arrays or attribute values; Remove and Set members edit the same children, raise Changed,
' and the Set members can call Save at once. Option Compare Text makes plain VB string comparisons
' here case-insensitive, while XPath matching stays case-sensitive.
Option Compare Text

Partial Friend Class CdatAppSets

    ''' <summary>
    ''' Returns the protocol entries of one application that have both a non-empty name and a
    ''' non-empty file, or Nothing when settings are not loaded; GetAppProtDataNodesElm walks this
    ''' list.
    ''' </summary>
    Public Function GetAppProtocolNdLst(ByRef strForAppName As String) _
                    As MSXML2.IXMLDOMNodeList
        GetAppProtocolNdLst = Nothing
        If Not mblnLoaded Then
            Exit Function
        End If
        GetAppProtocolNdLst = AppTypeElem.selectNodes( _
            "protocol[@application='" & strForAppName & "' and " & _
            "@name[.!=''] and @file[.!='']]")
    End Function

    ''' <summary>
    ''' Only service entries with a non-empty name are returned, unlike GetAppServiceList, which
    ''' accepts any name attribute.
    ''' </summary>
    Public Function GetAppServiceNdLst(ByRef strForAppName As String) _
                    As MSXML2.IXMLDOMNodeList
        GetAppServiceNdLst = Nothing
        If Not mblnLoaded Then
            Exit Function
        End If
        GetAppServiceNdLst = AppTypeElem.selectNodes( _
            "service[@application='" & strForAppName & "' and " & _
            "@name[.!='']]")
    End Function

    ''' <summary>
    ''' Schema entries count only when their file attribute is non-empty.
    ''' </summary>
    Public Function GetAppSchemaNdLst(ByRef strForAppName As String) _
                    As MSXML2.IXMLDOMNodeList
        GetAppSchemaNdLst = Nothing
        If Not mblnLoaded Then
            Exit Function
        End If
        GetAppSchemaNdLst = AppTypeElem.selectNodes( _
            "schema[@application='" & strForAppName & "' and " & _
            "@file[.!='']]")
    End Function

    ''' <summary>
    ''' True when the name appears either as the text of an application element or as the
    ''' application attribute of any child, so an application known only through a service or schema
    ''' entry still counts, unlike HasApplication.
    ''' </summary>
    Public Function ExistAppName(ByRef strAppName As String) As Boolean
        ExistAppName = False
        If Not mblnLoaded Then
            Exit Function
        End If
        ExistAppName = _
                AppTypeElem.selectSingleNode( _
                    "*[(name()='application' and .='" & strAppName & "') or " & _
                    "@application='" & strAppName & "']") _
                    IsNot Nothing
    End Function

    ''' <summary>
    ''' Looks the section up again on every access and yields Nothing when settings are not loaded,
    ''' so a caller that skips the mblnLoaded check receives Nothing here.
    ''' </summary>
    Private ReadOnly Property AppTypeElem() As MSXML2.IXMLDOMElement
        Get
            AppTypeElem = Nothing
            If Not mblnLoaded Then
                Exit Property
            End If
            AppTypeElem = mobjXMLAppSets.selectSingleNode("/application_settings/app-types")
            If AppTypeElem Is Nothing Then
                ' If the section is absent, rpU.InsertElm is asked for an app-types element under
                ' the document root, so even a read-only query can add an element to the document.
                AppTypeElem = rpU.InsertElm(mobjXMLAppSets.documentElement, "app-types", False, Nothing, "", False)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the name attribute of each service entry of the application, in document order; an
    ''' empty name yields an empty array without querying.
    ''' </summary>
    Public Function GetAppServiceList(strAppName As String) _
                    As String()
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim lngCont As Long
        Dim strAS() As String = {}

        If Not mblnLoaded Or strAppName = "" Then
            Return strAS
        End If
        objNdLst = AppTypeElem.selectNodes( _
            "service[@application='" & strAppName & "' and " & _
            "@name]")
        ' With no matches strAS stays the zero-length array, whose UBound is -1, so the loop below
        ' does not run.
        If objNdLst.length > 0 Then
            ReDim strAS(objNdLst.length - 1)
        End If
        For lngCont = 0 To UBound(strAS)
            strAS(lngCont) = rpU.GetAttribute(objNdLst(lngCont), "name")
        Next
        Return strAS
    End Function

    Public Function GetApplicationList(Optional blnIncludeLocal As Boolean = False) _
                    As String()
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim lngCont As Long
        ' An offset of 1 reserves index 0 for the local application name when it is requested;
        ' otherwise nodes start at index 0.
        Dim lngCount As Long = IIf(blnIncludeLocal, 1, 0)
        Dim strAL() As String = {}

        If Not mblnLoaded Then
            Return strAL
        End If
        objNdLst = AppTypeElem.selectNodes("application[.!='']")
        If objNdLst.length > 0 Then
            ReDim strAL(objNdLst.length + lngCount - 1)
        End If
        If blnIncludeLocal Then
            ' With no application entries the array is still empty, so the local name is appended
            ' to give a one-item array; the loop then runs from 1 to 0 and does nothing.
            If UBound(strAL) < 0 Then
                rpU.AddStringToArray(strAL, rpSettings.System_Renamed.LocalAppAsName, False, False, False)
            Else
                strAL(0) = rpSettings.System_Renamed.LocalAppAsName
            End If
        End If
        ' Node i goes to index i + lngCount; with three applications and the local name, the array
        ' has four items and nodes 0 to 2 fill indices 1 to 3.
        For lngCont = lngCount To UBound(strAL)
            strAL(lngCont) = objNdLst(lngCont - lngCount).text
        Next
        Return strAL
    End Function

    ''' <summary>
    ''' Collects the application attribute of every protocol and service entry that has a non-empty
    ''' one, passing each through rpU.AddStringToArray with the same flags.
    ''' </summary>
    Public Function GetApplicationListForProtocol() _
                    As String()
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim objChElm As MSXML2.IXMLDOMElement
        Dim strAL() As String = {}

        If Not mblnLoaded Then
            Return strAL
        End If
        objNdLst = AppTypeElem.selectNodes( _
            "*[(name()='protocol' or name()='service') and @application[.!='']]")
        For Each objChElm In objNdLst
            rpU.AddStringToArray(strAL, CType(objChElm.getAttribute("application"), String), True, False, False)
        Next
        Return strAL
    End Function

    Public Function GetAppSchemaFileList(strAppName As String,
                                         Optional blnReviewFolder As Boolean = False) _
                    As String()
        ' The folder is built before the guard, as base folder, then SfAppTypes, then the
        ' application name, each joined with a backslash.
        Dim strFolder As String = rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppTypes & "\" & strAppName
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim objChElm As MSXML2.IXMLDOMElement
        Dim strAL() As String = {}
        Dim blnOk As Boolean = True

        If Not mblnLoaded Or strAppName = "" Then
            Return strAL
        End If
        ' Gathers file attributes from type, protocol and schema entries alike, so one file can be
        ' reached through several entry kinds.
        objNdLst = AppTypeElem.selectNodes( _
            "*[(name()='type' or name()='protocol' or name()='schema') and " &
            "@application='" & strAppName & "' and @file]")
        For Each objChElm In objNdLst
            If blnReviewFolder Then
                ' A file is kept only when rpU.MyDir returns exactly its name, compared without
                ' regard to case under Option Compare Text; without blnReviewFolder, blnOk stays
                ' True and every file is kept.
                blnOk = rpU.MyDir(strFolder & "\" & objChElm.getAttribute("file"), FileAttribute.Normal) = _
                        objChElm.getAttribute("file")
            End If
            If blnOk Then
                rpU.AddStringToArray(strAL, CType(objChElm.getAttribute("file"), String), True, False, False)
            End If
        Next
        Return strAL
    End Function

    Public Function GetAppSchemaNabyByFile(strAppName As String,
                                           strSchemaFile As String) _
                   As String

        ' There is no mblnLoaded check here; when settings are not loaded, AppTypeElem is Nothing
        ' and that is what GetChildNdAttr receives.
        Return rpU.GetChildNdAttr(AppTypeElem,
                                  "schema[@application='" & strAppName & "' and @file='" & strSchemaFile & "']",
                                  "name")

    End Function

    Public Function GetAppTypeList(strAppName As String,
                                   Optional strSchemaFile As String = "") _
                    As String()
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim lngCont As Long
        Dim strATy() As String = {}

        If Not mblnLoaded Or strAppName = "" Then
            Return strATy
        End If
        ' For application X and file a.xsd the query is type[@application='X' and @file='a.xsd'
        ' and @document]; an empty schema file drops the file test.
        objNdLst = AppTypeElem.selectNodes(
            "type[@application='" & strAppName & "'" &
            IIf(strSchemaFile = "",
                "",
                " and @file='" & strSchemaFile & "'") &
            " and @document]")
        If objNdLst.length > 0 Then
            ReDim strATy(objNdLst.length - 1)
        End If
        ' Each result is the document attribute of a matching type entry, the same value
        ' RemoveAppType matches on.
        For lngCont = 0 To UBound(strATy)
            strATy(lngCont) = rpU.GetAttribute(objNdLst(lngCont), "document")
        Next
        Return strATy
    End Function

    Public Function GetAppProtList(strAppName As String,
                                   Optional strSchemaFile As String = "") _
                    As String()
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim lngCont As Long
        Dim strAP() As String = {}

        If Not mblnLoaded Or strAppName = "" Then
            Return strAP
        End If
        ' Same optional file filter as GetAppTypeList, here over protocol entries, returning their
        ' name attributes.
        objNdLst = AppTypeElem.selectNodes(
            "protocol[@application='" & strAppName & "' and @name" &
            IIf(strSchemaFile = "",
                "",
                " and @file='" & strSchemaFile & "'") &
            "]")
        If objNdLst.length > 0 Then
            ReDim strAP(objNdLst.length - 1)
        End If
        For lngCont = 0 To UBound(strAP)
            strAP(lngCont) = rpU.GetAttribute(objNdLst(lngCont), "name")
        Next
        Return strAP
    End Function

    Public Function GetAppProtElemName(strAppName As String,
                                       strProtName As String,
                                       Optional strSchemaFile As String = "") _
                    As String

        If Not mblnLoaded Then
            Return ""
        End If
        ' When no protocol matches, selectSingleNode gives Nothing and that is passed straight to
        ' rpU.GetAttribute.
        Return rpU.GetAttribute(AppTypeElem.selectSingleNode(
                                "protocol[@application='" & strAppName & "' and @name='" & strProtName & "'" &
                                IIf(strSchemaFile = "",
                                    "",
                                    " and @file='" & strSchemaFile & "'") &
                                "]"), "element")

    End Function

    ''' <summary>
    ''' Builds a fresh document rooted at protocols, tagged with the application name, and merges
    ''' the element lists of all its protocol and service definitions into it.
    ''' </summary>
    Public Function GetAppProtDataNodesElm(strAppName As String,
                                           Optional strSchemaFile As String = "",
                                           Optional blnCrosProtocolUniqueNames As Boolean = False _
                                          ) As MSXML2.IXMLDOMElement
        Dim objProtDataXML As MSXML2.DOMDocument60 = New MSXML2.DOMDocument60
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim objChElm As MSXML2.IXMLDOMElement
        Dim objXML As CdatXML = New CdatXML
        Dim strNames() As String = {}

        objProtDataXML = New MSXML2.DOMDocument60
        objProtDataXML.async = False
        objProtDataXML.setProperty("SelectionLanguage", "XPath")
        objProtDataXML.loadXML("<?xml version='1.0' encoding='utf-8'?><protocols/>")
        objProtDataXML.documentElement.setAttribute("application", strAppName)
        ' The return value is set before any check, so callers get at least an empty protocols
        ' root even when settings are not loaded or the name is empty.
        GetAppProtDataNodesElm = objProtDataXML.documentElement
        If Not mblnLoaded Or strAppName = "" Then
            Exit Function
        End If
        ' If the lookup raises an error, the element built so far is returned and the service pass
        ' is skipped.
        Try
            objNdLst = GetAppProtocolNdLst(strAppName)
        Catch ex As Exception
            Exit Function
        End Try
        For Each objChElm In objNdLst
            ' Clearing strNames gives each protocol its own duplicate list, because
            ' GetAppProtDataNodesInto recreates it empty; with the flag on, one list spans every
            ' protocol and service, so a prefix:name pair is copied at most once in the whole
            ' result.
            If Not blnCrosProtocolUniqueNames Then
                strNames = Nothing
            End If
            With objXML
                ' The shared CdatXML object is reloaded for each protocol name and its DOM read
                ' right after; a failed Load adds nothing for that protocol.
                If .Load("prot-sch-protocol", strAppName, "", 0, CType(objChElm.getAttribute("name"), String), False, False) Then
                    GetAppProtDataNodesInto(GetAppProtDataNodesElm, .DOM, "schema", strNames)
                End If
            End With
        Next
        Try
            objNdLst = GetAppServiceNdLst(strAppName)
        Catch ex As Exception
            Exit Function
        End Try
        For Each objChElm In objNdLst
            If Not blnCrosProtocolUniqueNames Then
                strNames = Nothing
            End If
            With objXML
                ' Services go through the same merge, loaded as prot-ws-protocol and recorded with
                ' type service.
                If .Load("prot-ws-protocol", strAppName, "", 0, CType(objChElm.getAttribute("name"), String), False, False) Then
                    GetAppProtDataNodesInto(GetAppProtDataNodesElm, .DOM, "service", strNames)
                End If
            End With
        Next
    End Function

    ''' <summary>
    ''' Appends one protocol child under objPrParElm and copies into it the qualifying element
    ''' definitions of objFromDom, using strNames to track prefix:name pairs already taken.
    ''' </summary>
    Private Sub GetAppProtDataNodesInto(ByRef objPrParElm As MSXML2.IXMLDOMElement,
                                        ByRef objFromDom As MSXML2.DOMDocument60,
                                        strType As String,
                                        ByRef strNames() As String)
        Dim objElems As MSXML2.IXMLDOMNodeList
        Dim objPrElm As MSXML2.IXMLDOMElement
        Dim objNewElm As MSXML2.IXMLDOMElement
        Dim objElm As MSXML2.IXMLDOMElement

        If strNames Is Nothing Then
            ' An empty array replaces Nothing so AddStringToArray always has an array to extend.
            ReDim strNames(-1)
        End If
        If objPrParElm Is Nothing Or objFromDom Is Nothing Or strNames Is Nothing Then
            Exit Sub
        End If
        ' Binding pd to rpData.NsActProtD lets the XPath below address elements in that namespace
        ' of the loaded document.
        objFromDom.setProperty("SelectionNamespaces", "xmlns:pd='" & rpData.NsActProtD & "'")
        objPrElm = rpU.InsertElm(objPrParElm, "protocol", False, Nothing, "", False)
        ' strType picks both the root attribute and the root element: schema reads schema-name
        ' under /pd:schema-protocol, service reads service-name under /pd:service-protocol.
        objPrElm.setAttribute("name", rpU.GetAttribute(objFromDom.documentElement, strType & "-name"))
        objPrElm.setAttribute("type", strType)
        ' Element definitions with by-type set to true, or with an empty name or ns-prefix, are
        ' skipped.
        objElems = objFromDom.selectNodes(
            "/pd:" & strType & "-protocol/pd:elements/pd:element[not(@by-type[.='true']) and @name[.!=''] and @ns-prefix[.!='']]")
        For Each objElm In objElems
            ' The key joins prefix and name, for example tns:Order; only elements for which
            ' AddStringToArray returns True are copied, and the protocol child stays even if none
            ' are.
            If rpU.AddStringToArray(strNames, objElm.getAttribute("ns-prefix") & ":" & objElm.getAttribute("name"), True, True, False) Then
                objNewElm = rpU.InsertElm(objPrElm, "element", False, Nothing, "", False)
                objNewElm.setAttribute("name", objElm.getAttribute("name"))
                objNewElm.setAttribute("ns-prefix", objElm.getAttribute("ns-prefix"))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Matches only application elements by their text, not entries that merely reference the name;
    ''' returns False when not loaded.
    ''' </summary>
    Public Function HasApplication(strAppName As String) _
                    As Boolean
        If Not mblnLoaded Then
            Exit Function
        End If
        HasApplication = _
            Not (AppTypeElem.selectSingleNode("application[.='" & strAppName & "']") Is Nothing)
    End Function

    Public Function HasAppSchemaProtocol(strAppName As String,
                                     strSchemaFile As String) _
                    As Boolean
        If Not mblnLoaded Then
            Exit Function
        End If
        ' True when any protocol entry of the application uses this schema file, whatever its
        ' name.
        HasAppSchemaProtocol = _
            Not (AppTypeElem.selectSingleNode("protocol[" &
                                              "@application='" & strAppName & "' and " &
                                              "@file='" & strSchemaFile & "']") Is Nothing)
    End Function

    Public Function HasAppServiceRegistration(strAppName As String,
                                              strServiceName As String) _
                   As Boolean
        If Not mblnLoaded Then
            Exit Function
        End If
        HasAppServiceRegistration = _
            Not (AppTypeElem.selectSingleNode("service[" &
                                              "@application='" & strAppName & "' and " &
                                              "@name='" & strServiceName & "']") Is Nothing)
    End Function

    ''' <summary>
    ''' Removes the application element together with every entry whose application attribute names
    ''' it; Changed is raised only if something was removed.
    ''' </summary>
    Public Sub RemoveApplication(strAppName As String)
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim objChElm As MSXML2.IXMLDOMElement

        If Not mblnLoaded Then
            Exit Sub
        End If
        objNdLst = AppTypeElem.selectNodes(
                "*[(name()='application' and .='" & strAppName & "') or " &
                "@application='" & strAppName & "']")
        For Each objChElm In objNdLst
            AppTypeElem.removeChild(objChElm)
            Changed = True
        Next
    End Sub

    Public Sub RemoveAppService(strAppName As String,
                                strServiceName As String)
        Dim objChElm As MSXML2.IXMLDOMElement

        If Not mblnLoaded Then
            Exit Sub
        End If
        ' Only the first matching service entry is removed.
        objChElm = AppTypeElem.selectSingleNode(
                "service[" &
                "@application='" & strAppName & "' and " &
                "@name='" & strServiceName & "']")
        If objChElm IsNot Nothing Then
            objChElm.parentNode.removeChild(objChElm)
            Changed = True
        End If
    End Sub

    Public Sub RemoveAppSchema(strAppName As String,
                               strSchemaFile As String)
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim objChElm As MSXML2.IXMLDOMElement

        If Not mblnLoaded Then
            Exit Sub
        End If
        ' Removes the type, protocol and schema entries for this application and file, the same
        ' three kinds GetAppSchemaFileList reads.
        objNdLst = AppTypeElem.selectNodes(
                "*[(name()='type' or name()='protocol' or name()='schema') and " &
                "@application='" & strAppName & "' and @file='" & strSchemaFile & "']")
        For Each objChElm In objNdLst
            AppTypeElem.removeChild(objChElm)
            Changed = True
        Next
    End Sub
    Public Sub RemoveAppProtocol(strAppName As String,
                               strProtocolName As String)
        Dim objNdLst As MSXML2.IXMLDOMNodeList
        Dim objChElm As MSXML2.IXMLDOMElement

        If Not mblnLoaded Then
            Exit Sub
        End If
        ' Protocols are matched here on their name attribute.
        objNdLst = AppTypeElem.selectNodes(
                "protocol[" &
                "@application='" & strAppName & "' and " &
                "@name='" & strProtocolName & "'" &
                "]")
        For Each objChElm In objNdLst
            AppTypeElem.removeChild(objChElm)
            Changed = True
        Next
    End Sub
    Public Sub RemoveAppType(strAppName As String,
                               strTypeName As String)
        Dim objChElm As MSXML2.IXMLDOMElement

        If Not mblnLoaded Then
            Exit Sub
        End If
        ' Type entries are matched on their document attribute, the value GetAppTypeList returns;
        ' only the first match is removed.
        objChElm = AppTypeElem.selectSingleNode(
                "type[" &
                "@application='" & strAppName & "' and " &
                "@document='" & strTypeName & "']")
        If objChElm IsNot Nothing Then
            objChElm.parentNode.removeChild(objChElm)
            Changed = True
        End If
    End Sub

    Public Sub SetApplication(strAppName As String,
                              Optional blnSaveSetts As Boolean = False)
        Dim objChElm As MSXML2.IXMLDOMElement

        If Not mblnLoaded Then
            Exit Sub
        End If
        ' The entry is added only when missing, and Changed and Save happen only on insertion, so
        ' repeating the call changes nothing.
        objChElm = AppTypeElem.selectSingleNode("application[.='" & strAppName & "']")
        If objChElm Is Nothing Then
            objChElm = rpU.InsertElm(AppTypeElem, "application", False, Nothing, "", False)
            objChElm.text = strAppName
            Changed = True
            If blnSaveSetts Then Save("")
        End If
    End Sub

    Public Sub SetAppService(strAppName As String,
                             strServiceName As String,
                             Optional blnSaveSetts As Boolean = False)
        Dim objChElm As MSXML2.IXMLDOMElement

        If Not mblnLoaded Then
            Exit Sub
        End If
        ' Keyed on application and service name; an existing entry is left as it is.
        objChElm = AppTypeElem.selectSingleNode(
            "service[" &
            "@application='" & strAppName & "' and " &
            "@name='" & strServiceName & "']")
        If objChElm Is Nothing Then
            objChElm = rpU.InsertElm(AppTypeElem, "service", False, Nothing, "", False)
            objChElm.setAttribute("application", strAppName)
            objChElm.setAttribute("name", strServiceName)
            Changed = True
            If blnSaveSetts Then Save("")
        End If
    End Sub

    Public Sub SetAppSchema(strAppName As String,
                            strSchemaFile As String,
                            Optional blnSaveSetts As Boolean = False,
                            Optional blnFxsFile As Boolean = False,
                            Optional blnJsonFile As Boolean = False,
                            Optional strElemName As String = "",
                            Optional strTypeName As String = "")
        Dim objChElm As MSXML2.IXMLDOMElement

        If Not mblnLoaded Then
            Exit Sub
        End If
        ' Schema entries are keyed on application and file.
        objChElm = AppTypeElem.selectSingleNode(
            "schema[" &
            "@application='" & strAppName & "' and " &
            "@file='" & strSchemaFile & "']")
        ' VB Or does not short-circuit, so both checks run even when objChElm is Nothing, and a
        ' True from either one rewrites an existing entry.
        If objChElm Is Nothing Or
                CheckFxsInfo(objChElm, blnFxsFile) Or
                CheckJsonInfo(objChElm, blnJsonFile) Then
            If objChElm Is Nothing Then
                objChElm = rpU.InsertElm(AppTypeElem, "schema", False, Nothing, "", False)
            End If
            objChElm.setAttribute("application", strAppName)
            objChElm.setAttribute("file", strSchemaFile)
            ' Element and name are written only when given, so an update keeps values stored
            ' earlier.
            If strElemName <> "" Then
                objChElm.setAttribute("element", strElemName)
            End If
            If strTypeName <> "" Then
                objChElm.setAttribute("name", strTypeName)
            End If
            ' Both checks run again once the attributes are set, JSON before FXS.
            CheckJsonInfo(objChElm, blnJsonFile)
            CheckFxsInfo(objChElm, blnFxsFile)
            Changed = True
            If blnSaveSetts Then Save("")
        End If
    End Sub
    Public Sub SetAppProtocol(strAppName As String,
                              strSchemaFile As String,
                              strProtocolName As String,
                              Optional blnSaveSetts As Boolean = False,
                              Optional blnFxsFile As Boolean = False,
                              Optional strElemName As String = "")
        Dim objChElm As MSXML2.IXMLDOMElement

        If Not mblnLoaded Then
            Exit Sub
        End If
        ' Protocols are keyed on application and name, so one protocol points at a single schema
        ' file.
        objChElm = AppTypeElem.selectSingleNode(
            "protocol[" &
            "@application='" & strAppName & "' and " &
            "@name='" & strProtocolName & "']")
        If objChElm Is Nothing Then
            objChElm = rpU.InsertElm(AppTypeElem, "protocol", False, Nothing, "", False)
            objChElm.setAttribute("application", strAppName)
            objChElm.setAttribute("name", strProtocolName)
            ' The element attribute is written only when the entry is created, even if it is
            ' empty.
            objChElm.setAttribute("element", strElemName)
        End If
        ' The FXS check and the file attribute are applied to new and existing entries alike.
        CheckFxsInfo(objChElm, blnFxsFile)
        objChElm.setAttribute("file", strSchemaFile)
        ' Changed is raised on every call, even when nothing differs, and Save runs whenever
        ' blnSaveSetts is set.
        Changed = True
        If blnSaveSetts Then Save("")
    End Sub

End Class
