' Manages parts of the application settings XML held by this class and two related XML files.
' ReloadProtocolMethods rewrites a service protocol document, swapping each schema-referencing
' element for its definition loaded from a schema protocol document, then saves it. The app-types
' members find or update "type" elements under AppTypeElem, keyed by application and document
' attributes, and do nothing until mblnLoaded is set. The versions members append, read and edit
' "version" elements under /application_settings/versions by position and set Changed. The branch
' members keep a separate dev-branches document in mobjDevBrchAllXml, loaded or created on demand,
' and copy branches into a history list in the settings document.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CdatAppSets

    ''' <summary>
    ''' Returns True only after every matching element is replaced and the save succeeds. Any failed
    ''' load, missing definition or failed save shows a message and returns False without saving, so
    ''' earlier replacements stay only in the in-memory DOM.
    ''' </summary>
    Public Function ReloadProtocolMethods(ByVal strAppName As String, ByVal strWsName As String) As Boolean

        Dim objServProt As New CdatXML
        Dim objNodes As IXMLDOMNodeList
        Dim objSetElm As IXMLDOMElement
        Dim objParmElm As IXMLDOMElement
        Dim objSchProt As CdatXML
        Dim elemName As String
        Dim strSchName As String
        Dim strNsPrefix As String
        Dim strSchExtName As String

        ReloadProtocolMethods = False

        With objServProt
            If Not .Load( _
                "prot-ws-protocol", strAppName, "", 0, strWsName, False, False) Then
                MsgBox(rpLang("dlgPutAProtTogether", 4, 11, 2, False, "", False) & _
                  objServProt.RpError.Description)
                Exit Function
            End If
            ' Binds the pd prefix to the protocol namespace. The pd: steps in the queries below
            ' need this binding to resolve.
            .DOM.setProperty("SelectionNamespaces", _
              "xmlns:pd='" & rpData.NsActProtD & "'")
            ' Matches element children of any request-structure or response-structure in every
            ' request group. An element matches only when it has a non-empty name and its from
            ' attribute begins with "schema:". local-name() matches the two structure elements
            ' whatever their namespace.
            objNodes = .SelectNodes( _
              "/pd:service-protocol/pd:requests/pd:requests-group" & _
              "/pd:request/*[local-name()='request-structure' or " & _
              "local-name()='response-structure']/pd:element" & _
              "[@name[.!=''] and starts-with(@from, 'schema:')]")
            ' Elements having from referencing external schema
            For Each objSetElm In objNodes ' Setting
                ' and After the namespace
                strSchExtName = rpU.SubstrAfter(objSetElm.getAttribute("from"), ":")
                ' An empty schema name after the colon ends the function with False, before
                ' anything is saved.
                If strSchExtName = "" Then Exit Function
                strNsPrefix = rpU.GetAttribute(objSetElm, "ns-prefix")
                elemName = objSetElm.getAttribute("name")
                ' A fresh CdatXML is used for each referencing element, so the same schema
                ' protocol may be loaded several times in one run.
                objSchProt = New CdatXML
                With objSchProt
                    If Not .Load( _
                        "prot-sch-protocol", strAppName, "", 0, strSchExtName, False, False) Then
                        MsgBox(rpLang("dlgPutAProtTogether", 4, 11, 2, False, "", False) & _
                          objSchProt.RpError.Description)
                        Exit Function
                    End If
                    .DOM.setProperty("SelectionNamespaces", _
                      "xmlns:pd='" & rpData.NsActProtD & "'")
                    ' The definition must match the name, and also the ns-prefix when the
                    ' referencing element carries one. With no prefix, any definition with that
                    ' name matches.
                    objParmElm = .SelectSingleNode( _
                      "/pd:schema-protocol/pd:elements/pd:element" & _
                      "[@name='" & elemName & "'" & _
                      IIf(strNsPrefix <> "", _
                      " and @ns-prefix='" & strNsPrefix & "'", "") & "]")
                    ' The message shows the missing element as prefix:name, or just name when
                    ' there is no prefix.
                    If objParmElm Is Nothing Then
                        MsgBox(rpLang("dlgPutAProtTogether", 4, 13, 1, False, "", False) & _
                          IIf(strNsPrefix <> "", strNsPrefix & ":", "") & _
                          elemName)
                        Exit Function
                    End If
                    ' The definition takes the reference's place in the same position, and then
                    ' the reference is removed.
                    objParmElm = objSetElm.parentNode.insertBefore( _
                       objParmElm, objSetElm)
                    objSetElm.parentNode.removeChild(objSetElm)
                    ' Restores from="schema:<name>" on the inserted definition, so it still
                    ' records its schema source and is matched again by the selection query on a
                    ' later reload.
                    objParmElm.setAttribute("from", "schema:" & strSchExtName)
                End With ' objSchProt
            Next ' objSetElm
            ' One save after all replacements are made.
            If Not .Save("", "", "", 0, "", False) Then
                MsgBox(rpLang("dlgPutAProtTogether", 4, 11, 1, False, "", False) & _
                  objServProt.RpError.Description)
                Exit Function
            End If
            ReloadProtocolMethods = True
        End With ' objServProt

    End Function

#Region "App Types element ('app-types') methods"

    ''' <summary>
    ''' Finds or creates the type element for the application/document pair, then updates its fxs
    ''' flag and file. It marks the settings changed and saves only when blnSaveSetts is True. It is
    ''' silently skipped when the settings are not loaded.
    ''' </summary>
    Public Sub SetAppType( _
          ByVal strAppName As String, _
          ByVal strDocType As String, _
          ByVal strSchemaFile As String, _
          Optional ByVal blnSaveSetts As Boolean = False, _
          Optional ByVal blnFxsFile As Boolean = False)

        Dim objSetElm As IXMLDOMElement

        If Not mblnLoaded Then Return

        objSetElm = AppTypeElem.selectSingleNode( _
                      "type[@application='" & strAppName & _
                      "' and @document='" & strDocType & "']")
        If objSetElm Is Nothing Then
            objSetElm = rpU.InsertElm(AppTypeElem, "type", False, Nothing, "", False)
            objSetElm.setAttribute("application", strAppName)
            objSetElm.setAttribute("document", strDocType)
        End If
        CheckFxsInfo(objSetElm, blnFxsFile)
        objSetElm.setAttribute("file", strSchemaFile)
        Me.Changed = True
        If blnSaveSetts Then Call Me.Save("")
    End Sub

    ''' <summary>
    ''' Returns True when the stored fxs value differs from the wanted one. A wanted True is stored
    ''' as "true", and a wanted False is stored as a missing attribute. For example, blnFxsFile
    ''' False with fxs="false" compares "" to "false" and gives True, so the attribute is removed.
    ''' </summary>
    Private Function CheckFxsInfo(ByRef objSettElm As IXMLDOMElement, _
            ByVal blnFxsFile As Boolean) As Boolean

        CheckFxsInfo = _
            IIf(blnFxsFile, "true", "") <> rpU.GetAttribute(objSettElm, "fxs")
        If Not objSettElm Is Nothing And CheckFxsInfo Then
            objSettElm.setAttribute("fxs", _
                IIf(blnFxsFile, "true", "false"))
            ' Setting "false" and then removing the attribute leaves False represented only by
            ' absence.
            If blnFxsFile = False Then objSettElm.removeAttribute("fxs")
        End If
    End Function

    ''' <summary>
    ''' Applies the same rule as CheckFxsInfo to the json attribute: "true" when set, no attribute
    ''' when not.
    ''' </summary>
    Private Function CheckJsonInfo(ByRef objSettElm As IXMLDOMElement, _
            ByVal blnJsonFile As Boolean) As Boolean

        CheckJsonInfo = _
            IIf(blnJsonFile, "true", "") <> rpU.GetAttribute(objSettElm, "json")
        If Not objSettElm Is Nothing And CheckJsonInfo Then
            objSettElm.setAttribute("json", _
                IIf(blnJsonFile, "true", "false"))
            If blnJsonFile = False Then objSettElm.removeAttribute("json")
        End If
    End Function

    ''' <summary>
    ''' True only when the matching type element has fxs exactly "true". Returns False when the
    ''' settings are not loaded or there is no app-types element.
    ''' </summary>
    Public Function IsTheAppTypeByFxs( _
                    ByRef strAppName As String, _
                    ByRef strTypeName As String) As Boolean

        Dim objSettElm As IXMLDOMElement

        IsTheAppTypeByFxs = False
        If Not mblnLoaded Then Exit Function
        If Not CheckAppTypesNode() Then Exit Function

        objSettElm = _
            AppTypeElem.selectSingleNode( _
            "type[@application='" & strAppName & "'" & _
            " and @document='" & strTypeName & "']")
        IsTheAppTypeByFxs = rpU.GetAttribute(objSettElm, "fxs") = "true"
    End Function

    ''' <summary>
    ''' Reads the json flag, which CheckJsonInfo stores as "true" or removes.
    ''' </summary>
    Public Function IsTheAppTypeByJson( _
                    ByRef strAppName As String, _
                    ByRef strTypeName As String) As Boolean

        Dim objSettElm As IXMLDOMElement

        IsTheAppTypeByJson = False
        If Not mblnLoaded Then Exit Function
        If Not CheckAppTypesNode() Then Exit Function

        objSettElm = _
            AppTypeElem.selectSingleNode( _
            "type[@application='" & strAppName & "'" & _
            " and @document='" & strTypeName & "']")
        IsTheAppTypeByJson = rpU.GetAttribute(objSettElm, "json") = "true"
    End Function

    ''' <summary>
    ''' The argument has the form "application:document" and is split at the colon into the two
    ''' lookup keys. Returns the file attribute, or "" when no type element matches.
    ''' </summary>
    Public Function GetAppTypeFileName(ByRef strAppAndType As String) As String

        Dim objSetElm As IXMLDOMElement

        GetAppTypeFileName = ""
        If Not mblnLoaded Then Return ""
        If Not CheckAppTypesNode() Then Return ""

        objSetElm = AppTypeElem.selectSingleNode( _
                      "type[@application='" & rpU.SubstrBefore(strAppAndType, ":") & _
                      "' and @document='" & rpU.SubstrAfter(strAppAndType, ":") & "']")
        If Not objSetElm Is Nothing Then
            GetAppTypeFileName = rpU.GetAttribute(objSetElm, "file")
        End If

    End Function

    ''' <summary>
    ''' Updates file only on an existing type element and never creates one. It does not set Changed
    ''' or save.
    ''' </summary>
    Public Function SetAppTypeFileName(ByRef strAppAndType As String, _
                                       ByRef strFileName As String) As Boolean
        ' Sets the application type attributes

        Dim objSetElm As IXMLDOMElement

        SetAppTypeFileName = False

        ' Return Nothing from a Boolean function yields False.
        If Not mblnLoaded Then Return Nothing
        If Not CheckAppTypesNode() Then Return Nothing

        objSetElm = _
            AppTypeElem.selectSingleNode( _
                      "type[@application='" & rpU.SubstrBefore(strAppAndType, ":") & _
                      "' and @document='" & rpU.SubstrAfter(strAppAndType, ":") & "']")
        If Not objSetElm Is Nothing Then
            objSetElm.setAttribute("file", strFileName)
            SetAppTypeFileName = True
        End If

    End Function

    ''' <summary>
    ''' Looks up a type element by its text content, not by the application and document attributes
    ''' that SetAppType writes.
    ''' </summary>
    Public Function AppTypesExistType(ByRef strType As String) As Boolean
        ' Returns True when exists type in the application types.

        AppTypesExistType = False
        If Not mblnLoaded Then Exit Function
        If Not CheckAppTypesNode() Then Exit Function

        If AppTypeElem.selectSingleNode( _
            "type[text()='" & strType & "']") _
          Is Nothing Then Exit Function

        AppTypesExistType = True

    End Function

    ''' <summary>
    ''' Returns the type element whose string value equals strType. Returns Nothing when the
    ''' settings are not loaded or there is no app-types element.
    ''' </summary>
    Private Function GetAppTypeElem(ByRef strType As String) As IXMLDOMElement

        GetAppTypeElem = Nothing

        If Not mblnLoaded Then Exit Function
        If Not CheckAppTypesNode() Then Exit Function
        GetAppTypeElem = _
          AppTypeElem.selectSingleNode("type[.='" & strType & "']")

    End Function

    Private Function CheckAppTypesNode() As Boolean
        ' Returns True when the application types element exists.

        CheckAppTypesNode = False
        If AppTypeElem Is Nothing Then Exit Function
        CheckAppTypesNode = True

    End Function

#End Region ' App Types element ('app-types') methods

#Region "Versions element ('versions') methods"

    ''' <summary>
    ''' Appends a new version at the end of the list, so it becomes the "last version" read by the
    ''' members below. The code attribute is major-minor-revision. code-no packs the parts as
    ''' major*10000 + minor*100 + revision; for example, 2, 5 and 13 give code "2-5-13" and code-no
    ''' 20513.
    ''' </summary>
    Public Sub VersionsAddVersion( _
        Optional ByRef strCaption As String = "", _
        Optional ByRef strMajor As String = "", _
        Optional ByRef strMinor As String = "", _
        Optional ByRef strRevision As String = "", _
        Optional ByRef strCreateTime As String = "", _
        Optional ByRef strStatus As String = "", _
        Optional ByRef strSubFolder As String = "", _
        Optional ByRef strLocation As String = "" _
        )
        ' Adds a version to the versions

        Dim objNewVerElem As IXMLDOMElement
        ' The element is created by the settings document that owns the root, so a document
        ' element must already exist.
        objNewVerElem = mobjXMLAppSets.documentElement.ownerDocument.createElement("version")
        objNewVerElem.setAttribute("create-time", strCreateTime)
        objNewVerElem.setAttribute("code", strMajor & "-" & strMinor & "-" & strRevision)
        objNewVerElem.setAttribute("code-no", _
            CStr(rpU.ConvertToInt(strMajor) * 10000 + rpU.ConvertToInt(strMinor) * 100 + rpU.ConvertToInt(strRevision)))
        objNewVerElem.setAttribute("caption", strCaption)
        objNewVerElem.setAttribute("major", strMajor)
        objNewVerElem.setAttribute("minor", strMinor)
        objNewVerElem.setAttribute("revision", strRevision)
        objNewVerElem.setAttribute("status", strStatus)
        objNewVerElem.setAttribute("subfolder", strSubFolder)
        objNewVerElem.setAttribute("location", strLocation)
        mobjXMLAppSets.selectSingleNode("/application_settings/versions").appendChild(objNewVerElem)
        Me.Changed = True

    End Sub

    ''' <summary>
    ''' Removes the version node at index VersionsCount - 1, so at least one version must exist.
    ''' </summary>
    Public Sub VersionsRemoveLastVersion()
        ' Removes the last version from the versions

        Dim objLastVerElem As IXMLDOMNode

        objLastVerElem = _
          mobjXMLAppSets.selectNodes("/application_settings/versions/version")( _
          Me.VersionsCount - 1)
        mobjXMLAppSets.selectSingleNode("/application_settings/versions").removeChild( _
          objLastVerElem)

        Me.Changed = True

    End Sub

    ''' <summary>
    ''' With no versions, returns the default "01-01-01" when loaded and "" when not. Otherwise the
    ''' result is built from the last version's major, minor and revision attributes, which is the
    ''' same format as its code attribute.
    ''' </summary>
    Public Function VersionsLastWholeCode() As String
        ' Returns the whole code of the last version.

        VersionsLastWholeCode = IIf(mblnLoaded, "01-01-01", "")
        If Me.VersionsCount > 0 Then
            VersionsLastWholeCode = _
              Me.VersionsLastVersionPropertyValue("major") & "-" & _
              Me.VersionsLastVersionPropertyValue("minor") & "-" & _
              Me.VersionsLastVersionPropertyValue("revision")
        End If

    End Function

    ''' <summary>
    ''' "Last" means the final version node in document order. Returns "" when there are no
    ''' versions.
    ''' </summary>
    Public Function VersionsLastVersionPropertyValue(ByRef strPropertyName As String) As String
        ' Returns the last version attribute value

        With mobjXMLAppSets
            If Me.VersionsCount > 0 Then
                Dim objVerElem As IXMLDOMElement = _
                  .selectNodes("/application_settings/versions/version")(VersionsCount - 1)
                Return rpU.GetAttribute(objVerElem, strPropertyName)
            Else
                Return ""
            End If
        End With

    End Function

    ''' <summary>
    ''' Builds the path BasicReplicFoldersVersions\&lt;last version subfolder&gt;\SfDevelop.
    ''' </summary>
    Public ReadOnly Property VersionsDevelopmentRef() As String
        ' Get the actual version ref
        Get
            Return Me.BasicReplicFoldersVersions & "\" & _
                Me.VersionsLastVersionPropertyValue("subfolder") & _
                "\" & rpSettings.System_Renamed.SfDevelop
        End Get
    End Property

    Public ReadOnly Property VersionsDevelopmentRefLbo() As String
        ' Get the last but one version development ref
        Get
            VersionsDevelopmentRefLbo = ""
            ' Needs at least two versions; with fewer it returns "".
            If Me.VersionsCount < 2 Then Exit Property
            Return Me.BasicReplicFoldersVersions & "\" & _
                Me.VersionsLastButOneVersnPropValue("subfolder") & "\" & _
                  rpSettings.System_Renamed.SfDevelop
        End Get
    End Property

    Public ReadOnly Property VersionsRolesRef() As String
        ' Gets the actual version roles ref
        Get
            ' Same shape as VersionsDevelopmentRef, but the last part is the roles subfolder.
            Return Me.BasicReplicFoldersVersions & "\" & _
                Me.VersionsLastVersionPropertyValue("subfolder") & _
                "\" & rpSettings.System_Renamed.SfRoles
        End Get
    End Property

    Public ReadOnly Property VersionsRolesRefLbo() As String
        ' Gets the last but one version roles ref
        Get
            VersionsRolesRefLbo = ""
            ' Needs at least two versions; with fewer it returns "".
            If Me.VersionsCount < 2 Then Exit Property
            Return Me.BasicReplicFoldersVersions & "\" & _
                Me.VersionsLastButOneVersnPropValue("subfolder") & "\" & _
                  rpSettings.System_Renamed.SfRoles
        End Get
    End Property

    ''' <summary>
    ''' Reads from the version at index VersionsCount - 2. Returns "" when there are fewer than two
    ''' versions.
    ''' </summary>
    Public Function VersionsLastButOneVersnPropValue(ByRef strPropertyName As String) As String
        ' Returns the last but one version attribute value

        With mobjXMLAppSets
            If Me.VersionsCount > 1 Then
                Dim objVerElem As IXMLDOMElement = _
                  .selectNodes("/application_settings/versions/version")( _
                  VersionsCount - 2)
                Return rpU.GetAttribute(objVerElem, strPropertyName)
            Else
                Return ""
            End If
        End With

    End Function

    ''' <summary>
    ''' intVerIndex is a zero-based position in the version list. Any error, such as an index with
    ''' no node, jumps to L0 and skips the update without setting Changed.
    ''' </summary>
    Public Sub VersionsVersionSetProperty(ByRef intVerIndex As Short, ByRef strPropertyName As String, ByRef strPropertyValue As String)
        ' Sets the version attribute value

        On Error GoTo L0
        Dim objVerElem As IXMLDOMElement = _
          mobjXMLAppSets.selectNodes("/application_settings/versions/version")(intVerIndex)
        objVerElem.setAttribute(strPropertyName, strPropertyValue)
        On Error GoTo 0
        Me.Changed = True
        Exit Sub
L0:
    End Sub

    ''' <summary>
    ''' Has no error trap, unlike the setter. The index is zero-based, the same as
    ''' VersionsVersionSetProperty.
    ''' </summary>
    Public Function VersionsVersionGetProperty(ByRef intVerIndex As Short, ByRef strPropertyName As String) As String
        ' Returns the version attribute value

        Dim objVerElem As IXMLDOMElement = _
          mobjXMLAppSets.selectNodes("/application_settings/versions/version")( _
          intVerIndex)
        Return rpU.GetAttribute(objVerElem, strPropertyName)
    End Function

    ''' <summary>
    ''' Uses the versions element's last child node rather than the version node list. Any error
    ''' skips the update and leaves Changed unset.
    ''' </summary>
    Public Sub VersionsLastVersionSetProperty(ByRef strPropertyName As String, ByRef strPropertyValue As String)
        ' Sets the last version attribute value

        On Error GoTo L0
        Dim objVerElem As IXMLDOMElement = _
          mobjXMLAppSets.selectSingleNode("/application_settings/versions").lastChild
        objVerElem.setAttribute(strPropertyName, strPropertyValue)
        On Error GoTo 0
        Me.Changed = True
        Exit Sub
L0:
    End Sub

#End Region ' Versions element ('versions') methods

#Region "Development branches (all) file"

    ''' <summary>
    ''' Clears mstrInstanceType and loads the dev-branches file. When loading fails, it creates an
    ''' empty document with a dev-branches root in memory, which is written only by
    ''' BranchAllDomSave.
    ''' </summary>
    Public Sub BranchAllDomInit()
        ' Initialises the instances dom

        mstrInstanceType = ""
        With mobjDevBrchAllXml
            If Not .Load("syst-dev-branches", "", "", 0, "", False, False) Then
                .SetAsNew("syst-dev-branches", "", "", 0, "", False)
                .InsertDocumentElement("dev-branches", "")
            End If
        End With ' mobjDevBrchAllXml

    End Sub

    ''' <summary>
    ''' Lists branches whose no is not 0 and whose code is not empty. Entries marked deleted="true"
    ''' are left out unless blnDeletedIncluded is True. blnForceInit reloads the file first, which
    ''' discards unsaved changes.
    ''' </summary>
    Public Function BranchAllNodeList(Optional ByVal blnDeletedIncluded As Boolean = False, _
                    Optional ByVal blnForceInit As Boolean = False) As IXMLDOMNodeList

        If blnForceInit Then Call Me.BranchAllDomInit()
        BranchAllNodeList = BranchAllElement.selectNodes( _
            "branch[@no!=0 and @code!=''" & _
            IIf(blnDeletedIncluded, "", " and not(@deleted[.='true'])") & "]")

    End Function

    Public Function BranchAllAddItemElement _
        (ByVal strName As String, Optional ByVal strFromCode As String = "") As IXMLDOMElement

        BranchAllAddItemElement = Nothing
        If strName = "" Then Exit Function
        ' A source code prefixes the name; for example, "feature" from "main" becomes the code
        ' "main-feature".
        If strFromCode <> "" Then strName = strFromCode & "-" & strName
        ' Returns not deleted or deleted
        BranchAllAddItemElement = BranchAllGetItemElement(strName, True, False)
        If Not BranchAllAddItemElement Is Nothing Then
            If rpU.GetAttribute(BranchAllAddItemElement, "deleted") = "true" Then
                BranchAllAddItemElement.removeAttribute("deleted")
            Else
                ' A live branch with this code is returned unchanged, and nothing is saved.
                Exit Function
            End If
        Else
            BranchAllAddItemElement = _
              rpU.InsertElm(BranchAllElement, "branch", False, Nothing, "", False)
            ' Numbers come from the maximum over all listed entries, deleted ones included, so a
            ' deleted branch's number is not reused. For example, nos 1, 2 and 5 (deleted) give 6.
            BranchAllAddItemElement.setAttribute _
              ("no", CStr(BranchAllGetMaxNo(False) + 1))
            BranchAllAddItemElement.setAttribute("code", strName)
            BranchAllAddItemElement.setAttribute("descr", "")
        End If
        ' When the save fails, returns Nothing and reloads from the file, which drops the
        ' in-memory change.
        If Not BranchAllDomSave() Then
            BranchAllAddItemElement = Nothing
            BranchAllDomInit()
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Returns 0 when no branch is listed. A no value that CLng cannot convert throws and is
    ''' skipped by the Catch.
    ''' </summary>
    Private Function BranchAllGetMaxNo(Optional ByVal blnForceInit As Boolean = False) As Long
        ' Returns the maximum value of the no attribute

        BranchAllGetMaxNo = 0
        ' Get the max code no which value is maximum
        For Each objItemElem As IXMLDOMElement In BranchAllNodeList(True, blnForceInit)
            Try
                If CLng(objItemElem.getAttribute("no")) > _
                    BranchAllGetMaxNo Then BranchAllGetMaxNo = objItemElem.getAttribute("no")
            Catch ex As Exception
                ' This assignment leaves the current maximum unchanged.
                BranchAllGetMaxNo = 0 + BranchAllGetMaxNo
            End Try
        Next

    End Function

    Public Function BranchAllGetItemElement(ByVal intNo As Long, _
                        Optional ByVal blnForceInit As Boolean = False, _
                        Optional ByVal blnSkipDeleted As Boolean = False) As IXMLDOMElement

        ' A number of zero or less returns Nothing before any reload or lookup.
        If intNo <= 0 Then Return Nothing

        If blnForceInit Then Call Me.BranchAllDomInit()
        Return BranchAllElement.selectSingleNode( _
            "branch[@no=" & intNo & _
            IIf(blnSkipDeleted, " and not(@deleted[.='true'])", "") & "]")

    End Function

    Public Function BranchAllGetItemElement(ByVal strCode As String, _
                        Optional ByVal blnForceInit As Boolean = False, _
                        Optional ByVal blnSkipDeleted As Boolean = False) As IXMLDOMElement

        ' A blank or whitespace-only code returns Nothing. Otherwise the code is matched exactly,
        ' without trimming.
        If Trim(strCode) = "" Then Return Nothing

        If blnForceInit Then Call Me.BranchAllDomInit()
        Return BranchAllElement.selectSingleNode( _
            "branch[@code='" & strCode & "'" & _
            IIf(blnSkipDeleted, " and not(@deleted[.='true'])", "") & "]")

    End Function

    Public Function BranchAllSetItemDeleted(ByVal intNo As Long, _
                        Optional ByVal blnForceInit As Boolean = False) As Boolean

        ' Marks the numbered entry deleted, even if it is already deleted. The file is saved only
        ' when SetAttribute reports success, and the result is then the save result.
        BranchAllSetItemDeleted = rpU.SetAttribute(BranchAllGetItemElement(intNo, blnForceInit, False), _
          "deleted", "true", "")
        If Not BranchAllSetItemDeleted Then Exit Function
        BranchAllSetItemDeleted = BranchAllDomSave()

    End Function

    ReadOnly Property BranchAllElement() As IXMLDOMElement
        ' Returns the branches root element

        Get
            ' Loads or creates the document first, so callers always get a root element even when
            ' the file does not exist yet.
            If Not mobjDevBrchAllXml.Loaded Then Call BranchAllDomInit()
            Return mobjDevBrchAllXml.DocumentElement()
        End Get

    End Property

    ReadOnly Property BranchAllFolder() As String
        Get
            If Not mobjDevBrchAllXml.Loaded Then Call BranchAllDomInit()
            Return mobjDevBrchAllXml.Folder()
        End Get
    End Property

    Public Function BranchAllDomSave() As Boolean
        ' Saves the file

        BranchAllDomSave = False
        With mobjDevBrchAllXml
            ' Returns False without loading when the document was never initialised.
            If Not .Loaded Then Exit Function
            BranchAllDomSave = .Save("", "", "", 0, "", False)
        End With
    End Function

#End Region ' Development branches (all) file

    Public ReadOnly Property BranchNodeList() As IXMLDOMNodeList
        ' Returns the branch nodes

        Get
            ' Reads the main settings document under any root element name. There is no deleted
            ' filter here, only a non-empty code and no > 0.
            Return mobjXMLAppSets.selectNodes( _
                "/*/branches/branch[@code[.!=''] and @no[.>0]]")
        End Get
    End Property

    Public ReadOnly Property BranchHistoryNodeList() As IXMLDOMNodeList
        ' Returns the branch history nodes

        Get
            Return mobjXMLAppSets.selectNodes( _
                "/*/branches-history/branch[@code[.!=''] and @no[.>0]]")
        End Get
    End Property

    Public ReadOnly Property BranchCodeAttNodeList() As IXMLDOMNodeList
        ' Returns the branch code attribute nodes

        Get
            ' Returns the code attribute nodes themselves rather than the branch elements.
            Return mobjXMLAppSets.selectNodes( _
                "/*/branches/branch[@code[.!=''] and @no[.>0]]/@code")
        End Get
    End Property

    Public ReadOnly Property BranchHistoryCodeAttNodeList() As IXMLDOMNodeList
        ' Returns the branch history code attribute nodes

        Get
            Return mobjXMLAppSets.selectNodes( _
                "/*/branches-history/branch[@code[.!=''] and @no[.>0]]/@code")
        End Get
    End Property

    Public Function BranchHistoryStrings(Optional ByVal blnAddDescr As Boolean = False) As String()

        Dim objBranchElem As IXMLDOMElement

        ' Each access to BranchHistoryNodeList runs the query again. With zero nodes, ReDim to -1
        ' gives an empty array.
        ReDim BranchHistoryStrings(BranchHistoryNodeList.length - 1)
        For lngBranchIndex As Long = 0 To BranchHistoryNodeList.length - 1
            objBranchElem = _
                BranchHistoryNodeList(lngBranchIndex)
            ' Each entry is "code", or "code:descr" when blnAddDescr is True.
            BranchHistoryStrings.SetValue( _
              objBranchElem.getAttribute("code") & _
                IIf(blnAddDescr, ":" & objBranchElem.getAttribute("descr"), ""), lngBranchIndex)
        Next
    End Function

    Public Function BranchStrings(Optional ByVal blnAddDescr As Boolean = False) As String()

        Dim objBranchElem As IXMLDOMElement

        ' With zero branches, ReDim to -1 gives an empty array.
        ReDim BranchStrings(BranchNodeList.length - 1)
        For lngBranchIndex As Long = 0 To BranchNodeList.length - 1
            objBranchElem = _
                BranchNodeList(lngBranchIndex)
            BranchStrings.SetValue( _
              objBranchElem.getAttribute("code") & _
                IIf(blnAddDescr, ":" & objBranchElem.getAttribute("descr"), ""), lngBranchIndex)
        Next
    End Function

    ''' <summary>
    ''' Starts from the history strings and appends each current branch string for which
    ''' BranchHistoryGet returns Nothing. For example, history A, B with branches B, C gives A, B,
    ''' C.
    ''' </summary>
    Public Function BranchInstanceStrings( _
            Optional ByVal blnAddDescr As Boolean = False) As String()
        ' Returns branches and history not in branches.

        Dim strBranchStrings() As String = BranchStrings(blnAddDescr)

        BranchInstanceStrings = _
            BranchHistoryStrings(blnAddDescr)
        For lngBranchIndex As Long = 0 To UBound(strBranchStrings)
            If BranchHistoryGet(strBranchStrings(lngBranchIndex)) Is Nothing Then
                ' Grows the array by one for each append. An empty history has UBound -1, so the
                ' first append lands at index 0.
                ReDim Preserve BranchInstanceStrings(UBound(BranchInstanceStrings) + 1)
                BranchInstanceStrings.SetValue( _
                    strBranchStrings(lngBranchIndex), UBound(BranchInstanceStrings))
            End If
        Next
    End Function

    ''' <summary>
    ''' Creates branches-history under the root if it is missing. It then deep-copies each current
    ''' branch not already in history and stamps it with by-version. Returns True even when nothing
    ''' is copied, and False only when there is no settings document or the history element cannot
    ''' be made.
    ''' </summary>
    Public Function BranchSaveToHistory( _
            Optional ByVal strByVersion As String = "" _
            ) As Boolean

        Dim objBranchElem As IXMLDOMElement

        BranchSaveToHistory = False
        If mobjXMLAppSets Is Nothing Then Exit Function

        Dim objBranchesHistElem As IXMLDOMElement = _
              mobjXMLAppSets.selectSingleNode("/*/branches-history")
        If objBranchesHistElem Is Nothing Then
            objBranchesHistElem = _
                rpU.InsertElm(mobjXMLAppSets.documentElement, "branches-history", False, Nothing, "", False)
        End If

        If objBranchesHistElem Is Nothing Then Exit Function
        For Each objBranchElem In BranchNodeList()
            ' Branches are cloned rather than moved, so the branches list keeps its elements.
            If Me.BranchHistoryGet(objBranchElem.getAttribute("code")) Is Nothing Then
                ' - is not in branches history but is in branches: inserts
                rpU.SetAttribute( _
                  objBranchesHistElem.appendChild(objBranchElem.cloneNode(True)), _
                  "by-version", strByVersion, "")
                mblnChanged = True
            End If
        Next

        BranchSaveToHistory = True

    End Function

End Class
