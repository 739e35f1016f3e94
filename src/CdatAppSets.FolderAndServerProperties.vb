' Exposes folder, server, version, database-creation and initial-text settings as typed properties
' over the XML settings document held in mobjXMLAppSets. Each getter finds an element or attribute
' by XPath, usually through an rpU helper, and converts its text to the property type. Several
' getters substitute a default when the stored value is empty or out of range. Each setter writes
' the value back and then raises Changed. Some accessors first check mblnLoaded and give the
' type's default until the document is loaded, and the ...Node properties create their node when
' it is absent so that later direct writes have something to update.
Option Compare Text

Imports MSXML2

Partial Friend Class CdatAppSets

    Public ReadOnly Property BasicReplicFoldersUpdateNode() As IXMLDOMNode
        Get
            Dim objNdResult As IXMLDOMNode = Nothing
            ' Before the settings are loaded, Exit Property leaves the property's own return value
            ' unassigned, so callers receive Nothing rather than an error.
            If Not mblnLoaded Then Exit Property

            ' The path is relative to the document element, so this lookup works whatever the root
            ' element is called.
            objNdResult = mobjXMLAppSets.documentElement.selectSingleNode("basic/replicator-folders/updates")
            If objNdResult Is Nothing Then
                ' When the updates element is missing it is created under replicator-folders and
                ' returned, so callers always get a node as long as replicator-folders exists.
                objNdResult = rpU.InsertElm(CType(mobjXMLAppSets.documentElement.selectSingleNode(
                  "basic/replicator-folders"), IXMLDOMElement), "updates")
            End If
            BasicReplicFoldersUpdateNode = objNdResult
        End Get
    End Property

    Public Property BasicReplicFoldersUpdate() As String
        Get
            Dim strResult As String = ""

            '********* begin: basic ***************
            If Not mblnLoaded Then Return strResult
            ' Not-loaded callers get the empty string set above. Otherwise GetRootChildNdText
            ' resolves the path from the root, the same location the setter writes to.
            strResult = rpU.GetRootChildNdText(mobjXMLAppSets, "basic/replicator-folders/updates")
            BasicReplicFoldersUpdate = strResult
        End Get
        Set(Value As String)
            ' This absolute path only matches when the root element is named application_settings.
            ' The write itself is delegated to SetChildNdText on the replicator-folders parent
            ' with the child name updates.
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings" +
                                     "/basic/replicator-folders"), IXMLDOMElement), "updates", Value)
            ' Every setter in this file ends by raising Changed, so the object records that the
            ' settings document differs from what was loaded.
            Changed = True
        End Set
    End Property

    Public ReadOnly Property BasicReplicFoldersSystemNd() As IXMLDOMNode
        Get
            ' There is no load check and no creation here: the result is Nothing whenever the
            ' system element is absent, unlike BasicReplicFoldersUpdateNode.
            Return (mobjXMLAppSets.selectSingleNode("/application_settings/basic/replicator-folders/system"))
        End Get
    End Property

    Public Property BasicReplicFoldersAppSyst() As String
        Get
            Return (rpU.GetRootChildNdText(mobjXMLAppSets, "basic/replicator-folders/app-syst"))
        End Get
        Set(Value As String)
            ' The text is assigned straight onto the selected node, so the app-syst element must
            ' already exist in the document.
            mobjXMLAppSets.selectSingleNode(
             "/application_settings/basic/replicator-folders/app-syst").text = Value
            Changed = True
        End Set
    End Property

    Public Property BasicReplicFoldersXdsDsgDocSubfolder() As String
        Get
            Return (rpU.GetRootChildNdText(mobjXMLAppSets, "basic/replicator-folders/xds-dsg-doc-subfolder"))
        End Get
        Set(Value As String)
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings" +
                                     "/basic/replicator-folders"), IXMLDOMElement), "xds-dsg-doc-subfolder", Value)
            Changed = True
        End Set
    End Property


    Public Property BasicReplicFoldersUseDocFolderForXdsDsg() As Boolean
        Get
            Dim blnResult As Boolean = False

            If Not mblnLoaded Then Exit Property
            ' The flag is an attribute of the replicator-folders element, read through
            ' GetBoolAttr. Before loading, the getter returns False.
            blnResult = rpU.GetBoolAttr(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings" +
             "/basic/replicator-folders"), IXMLDOMElement), "use-doc-folder-for-xds-dsg")
            BasicReplicFoldersUseDocFolderForXdsDsg = blnResult
        End Get
        Set(Value As Boolean)
            If Not mblnLoaded Then Exit Property
            ' The setter reaches the same attribute from the basic element by naming
            ' replicator-folders as the child. IIf supplies the literal strings "true" or "false".
            rpU.SetChildNdAttr(CType(mobjXMLAppSets.selectSingleNode("/application_settings/basic"), IXMLDOMElement),
             "replicator-folders", "use-doc-folder-for-xds-dsg", IIf(Value, "true", "false"), False)
            Changed = True
        End Set
    End Property

    Public Property BasicReplicFoldersVersions() As String
        Get
            Return (rpU.GetRootChildNdText(mobjXMLAppSets, "basic/replicator-folders/versions"))
        End Get
        Set(Value As String)
            ' Like the other direct text assignments, this requires the versions element to be
            ' present already.
            mobjXMLAppSets.selectSingleNode(
             "/application_settings/basic/replicator-folders/versions").text = Value
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersIsOnLine() As Boolean
        Get
            Dim blnResult As Boolean = False

            ' An unloaded document reads as False, and the setter below then writes nothing and
            ' does not raise Changed.
            If Not mblnLoaded Then Exit Property
            blnResult = rpU.GetBoolAttr(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings/basic/server-folders"), IXMLDOMElement),
             "on-line")
            BasicServerFoldersIsOnLine = blnResult
        End Get
        Set(Value As Boolean)
            If Not mblnLoaded Then Exit Property
            ' The write targets the on-line attribute node itself, which must exist. Calling
            ' BasicServerFoldersIsOnLineNode first guarantees that, because it creates the
            ' attribute when missing.
            mobjXMLAppSets.selectSingleNode("/application_settings/basic/server-folders/@on-line").text = rpU.ConvertFromBoolean(Value)
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersFtpUserName() As String
        Get
            Dim strResult As String = ""

            If Not mblnLoaded Then Return strResult
            ' The read addresses the ftp-user attribute on the server-folders element. The setter
            ' reaches the same attribute through SetChildNdAttr with the path basic/server-folders
            ' from the document element.
            strResult = rpU.GetAttribute(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings/basic/server-folders"), IXMLDOMElement),
             "ftp-user")
            BasicServerFoldersFtpUserName = strResult
        End Get
        Set(Value As String)
            If Not mblnLoaded Then Exit Property
            rpU.SetChildNdAttr(mobjXMLAppSets.documentElement, "basic/server-folders", "ftp-user", Value, False)
            Changed = True
        End Set
    End Property

    Public ReadOnly Property BasicServerFoldersIsOnLineNode() As IXMLDOMNode
        Get
            Dim objNdResult As IXMLDOMNode = Nothing
            Dim objElemServerFolders As IXMLDOMElement

            ' Returns Nothing until the settings are loaded.
            If Not mblnLoaded Then Exit Property

            objNdResult = mobjXMLAppSets.selectSingleNode("/application_settings/basic/server-folders/@on-line")
            ' A missing attribute is created with the value false and then re-selected relative to
            ' its element. For example, an empty server-folders element becomes server-folders
            ' on-line="false", and that new attribute node is returned.
            If objNdResult Is Nothing Then
                objElemServerFolders = CType(
                 mobjXMLAppSets.selectSingleNode("/application_settings/basic/server-folders"), IXMLDOMElement)
                objElemServerFolders.setAttribute("on-line", "false")
                objNdResult = objElemServerFolders.selectSingleNode("@on-line")
            End If
            BasicServerFoldersIsOnLineNode = objNdResult
        End Get
    End Property

    ''' <summary>
    ''' The area type becomes part of an attribute name on the basic element. For example,
    ''' "intranet" with 12 stores version-of-intranet="12". Nothing is written and Changed stays
    ''' unset when the document is not loaded.
    ''' </summary>
    Public Sub SetUpdateAreaVersion(ByRef strAreaType As String, ByVal lngValue As Long)
        If Not mblnLoaded Then Exit Sub

        rpU.SetChildNdAttr(mobjXMLAppSets.documentElement, "basic",
         "version-of-" & strAreaType, CStr(lngValue), False)
        Changed = True
    End Sub

    Public Function GetUpdateAreaVersion(ByRef strAreaType As String) As Long
        Dim lngResult As Long = 0

        ' An unloaded document yields 0. Otherwise the attribute built from the same "version-of-"
        ' prefix is converted by ConvAttrToLngLng, so this pairs with SetUpdateAreaVersion for any
        ' area name.
        If Not mblnLoaded Then Exit Function
        lngResult = rpU.ConvAttrToLngLng(CType(
           mobjXMLAppSets.selectSingleNode("/application_settings/basic"), IXMLDOMElement),
           "version-of-" & strAreaType)

        GetUpdateAreaVersion = lngResult
    End Function

    Public Property BasicVersionOfIntranet() As Long
        Get
            ' Intranet and brimeria versions are just two fixed area names routed through the
            ' shared get and set pair above.
            Return (GetUpdateAreaVersion("intranet"))
        End Get
        Set(Value As Long)
            ' The string literal is passed ByRef, so VB passes a temporary and nothing is written
            ' back.
            SetUpdateAreaVersion("intranet", Value)
        End Set
    End Property

    Public Property BasicVersionOfBrimeria() As Long
        Get
            Return (GetUpdateAreaVersion("brimeria"))
        End Get
        Set(Value As Long)
            SetUpdateAreaVersion("brimeria", Value)
        End Set
    End Property

    Public Property BasicAskBeforeCloseVer() As Boolean
        Get
            ' This flag is kept as the text of a child of basic and converted with
            ' ConvertToBoolean on read and ConvertFromBoolean on write. The actualize-off,
            ' actualize-beta and enforce-password properties below follow the same pattern.
            Return (rpU.ConvertToBoolean(rpU.GetChildNdText(
                mobjXMLAppSets.selectSingleNode("/application_settings/basic"), "ask-before-close-ver")))
        End Get
        Set(Value As Boolean)
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/basic"), IXMLDOMElement),
             "ask-before-close-ver", RpTransfer.rpU.ConvertFromBoolean(Value))
            Changed = True
        End Set
    End Property

    Public Property BasicActuOff() As Boolean
        Get
            Return (rpU.ConvertToBoolean(rpU.GetChildNdText(
                mobjXMLAppSets.selectSingleNode("/application_settings/basic"), "actualize-off")))
        End Get
        Set(Value As Boolean)
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/basic"), IXMLDOMElement),
             "actualize-off", RpTransfer.rpU.ConvertFromBoolean(Value))
            Changed = True
        End Set
    End Property

    Public Property BasicActuBetaV() As Boolean
        Get
            Return (rpU.ConvertToBoolean(rpU.GetChildNdText(
                mobjXMLAppSets.selectSingleNode("/application_settings/basic"), "actualize-beta")))
        End Get
        Set(Value As Boolean)
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/basic"), IXMLDOMElement),
             "actualize-beta", RpTransfer.rpU.ConvertFromBoolean(Value))
            Changed = True
        End Set
    End Property

    Public Property BasicEnforcePassword() As Boolean
        Get
            Return (rpU.ConvertToBoolean(rpU.GetChildNdText(
                mobjXMLAppSets.selectSingleNode("/application_settings/basic"), "enforce-password")))
        End Get
        Set(Value As Boolean)
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/basic"), IXMLDOMElement),
             "enforce-password", RpTransfer.rpU.ConvertFromBoolean(Value))
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersWebDirVal() As String
        Get
            Return rpU.GetAttribute(CType(mobjXMLAppSets.selectSingleNode("/*/basic/server-folders/web-root"),
                IXMLDOMElement), "web-dir-val")
        End Get
        Set(Value As String)
            ' Before storing, the value passes through TreatWithAnInvalidEndSlash, while the
            ' getter returns the attribute exactly as stored.
            rpU.SetAttribute(CType(mobjXMLAppSets.selectSingleNode(
             "/*/basic/server-folders/web-root"), IXMLDOMElement),
             "web-dir-val", rpU.TreatWithAnInvalidEndSlash(Value), "")
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersWebDirBln() As Boolean
        Get
            Return rpU.GetBoolAttr(CType(mobjXMLAppSets.selectSingleNode("/*/basic/server-folders/web-root"),
                IXMLDOMElement), "web-dir-bln")
        End Get
        Set(Value As Boolean)
            ' The attribute is stored as the literal "true" or "false" from IIf and read back with
            ' GetBoolAttr.
            rpU.SetAttribute(CType(mobjXMLAppSets.selectSingleNode(
                "/*/basic/server-folders/web-root"), IXMLDOMElement), "web-dir-bln",
                IIf(Value, "true", "false"), "")
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersDadDirVal() As String
        Get
            ' The database element uses the same layout as web-root: its text is
            ' BasicServerFoldersDatabase and its dad-dir-val and dad-dir-bln attributes sit
            ' alongside.
            Return rpU.GetAttribute(CType(mobjXMLAppSets.selectSingleNode("/*/basic/server-folders/database"),
                IXMLDOMElement), "dad-dir-val")
        End Get
        Set(Value As String)
            rpU.SetAttribute(CType(mobjXMLAppSets.selectSingleNode(
             "/*/basic/server-folders/database"), IXMLDOMElement),
             "dad-dir-val", rpU.TreatWithAnInvalidEndSlash(Value), "")
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersDadDirBln() As Boolean
        Get
            Return rpU.GetBoolAttr(CType(mobjXMLAppSets.selectSingleNode("/*/basic/server-folders/database"),
                IXMLDOMElement), "dad-dir-bln")
        End Get
        Set(Value As Boolean)
            rpU.SetAttribute(CType(mobjXMLAppSets.selectSingleNode(
                "/*/basic/server-folders/database"), IXMLDOMElement), "dad-dir-bln",
                IIf(Value, "true", "false"), "")
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersWebRoot() As String
        Get
            Return (rpU.GetRootChildNdText(mobjXMLAppSets, "basic/server-folders/web-root"))
        End Get
        Set(Value As String)
            ' The web-root element must exist for this assignment. BasicServerFoldersWebRootNode
            ' creates it when absent.
            mobjXMLAppSets.selectSingleNode(
             "/application_settings/basic/server-folders/web-root").text = Value
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersDefaultInit() As String
        Get
            ' The default-init attribute of server-folders is read and written through the same
            ' document-element-relative path, so the getter and setter stay symmetric.
            Return (rpU.GetChildNdAttr(mobjXMLAppSets.documentElement,
             "basic/server-folders", "default-init"))
        End Get
        Set(Value As String)
            rpU.SetChildNdAttr(mobjXMLAppSets.documentElement,
             "basic/server-folders", "default-init", Value, False)
            Changed = True
        End Set
    End Property

    Public ReadOnly Property BasicServerFoldersWebRootNode() As IXMLDOMNode
        Get
            Dim objNdResult As IXMLDOMNode

            ' There is no mblnLoaded check. A missing web-root element is inserted under
            ' server-folders, so the attribute and text accessors for web-root then find an
            ' element.
            objNdResult = mobjXMLAppSets.documentElement.selectSingleNode("basic/server-folders/web-root")
            If objNdResult Is Nothing Then
                objNdResult = rpU.InsertElm(CType(mobjXMLAppSets.documentElement.selectSingleNode(
                    "basic/server-folders"), IXMLDOMElement), "web-root")
            End If
            BasicServerFoldersWebRootNode = objNdResult
        End Get
    End Property

    Public Property BasicServerFoldersDatabase() As String
        Get
            Return (rpU.GetRootChildNdText(mobjXMLAppSets, "basic/server-folders/database"))
        End Get
        Set(Value As String)
            mobjXMLAppSets.selectSingleNode(
             "/application_settings/basic/server-folders/database").text = Value
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersProgram() As String
        Get
            Return (rpU.GetRootChildNdText(mobjXMLAppSets, "basic/server-folders/program"))
        End Get
        Set(Value As String)
            ' The program folder passes through TreatWithAnInvalidEndSlash before it is written as
            ' child text of server-folders.
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings" +
                                     "/basic/server-folders"), IXMLDOMElement), "program", rpU.TreatWithAnInvalidEndSlash(Value))
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersSrvName() As String
        Get
            ' The server name passes through TreatWithAnInvalidEndSlash on both read and write, so
            ' stored and returned values go through the same treatment.
            Return rpU.TreatWithAnInvalidEndSlash(rpU.GetChildNdText(CType(
                mobjXMLAppSets.selectSingleNode("/application_settings/basic/server-folders"), IXMLDOMElement),
                "srv-name"))
        End Get
        Set(Value As String)
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings" +
                                     "/basic/server-folders"), IXMLDOMElement), "srv-name", rpU.TreatWithAnInvalidEndSlash(Value))
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersSrvXSettsSrc() As String
        Get
            ' This is a plain attribute of server-folders, read and written without conversion.
            Return rpU.GetAttribute(CType(
                mobjXMLAppSets.selectSingleNode("/application_settings/basic/server-folders"), IXMLDOMElement),
                "xsett-src-srv-ref")
        End Get
        Set(Value As String)
            rpU.SetAttribute(CType(mobjXMLAppSets.selectSingleNode(
             "/application_settings/basic/server-folders"), IXMLDOMElement),
             "xsett-src-srv-ref", Value, "")
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersSrvCombAuth() As Boolean
        Get
            Dim blnResult As Boolean

            ' Until loading, this reads as False, and the setter returns without writing or
            ' raising Changed.
            If Not mblnLoaded Then Exit Property
            blnResult = rpU.GetBoolAttr(CType(
                 mobjXMLAppSets.selectSingleNode("/application_settings/basic/server-folders"), IXMLDOMElement),
                 "combinated-auth")
            BasicServerFoldersSrvCombAuth = blnResult
        End Get
        Set(Value As Boolean)
            If Not mblnLoaded Then Exit Property
            rpU.SetAttribute(CType(mobjXMLAppSets.selectSingleNode(
                "/application_settings/basic/server-folders"), IXMLDOMElement),
                "combinated-auth", rpU.ConvertFromBoolean(Value), "")
            Changed = True
        End Set
    End Property

    Public Property BasicServerFoldersSrvInstcName() As String
        Get
            ' The instance name is child text of server-folders, passed through unchanged in both
            ' directions.
            Return (rpU.GetChildNdText(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings/basic/server-folders"), IXMLDOMElement),
             "srv-instance-name"))
        End Get
        Set(Value As String)
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings" +
                                     "/basic/server-folders"), IXMLDOMElement), "srv-instance-name", Value)
            Changed = True
        End Set
    End Property

    Public Property AccNumberOfLevels() As Short
        Get
            Return 50
        End Get
        Set(Value As Short)
            mobjXMLAppSets.selectSingleNode(
             "/application_settings/html-pages/access/number-of-levels").text = CStr(Value)
            Changed = True
        End Set
    End Property


    Public Property PagesOtherInitXItmShId() As Long
        Get
            Dim lngResult As Long

            ' The stored text is converted with ConvertToLng, and any result under 1000 is
            ' replaced. For example, a stored 250 is reported as 4000 and a stored 5200 as 5200.
            ' The replacement is not written back.
            lngResult = rpU.ConvertToLng(rpU.GetChildNdText(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings/html-pages/access"), IXMLDOMElement),
             "init-xitm-shd-id"))
            If lngResult < 1000 Then
                lngResult = 4000
            End If
            PagesOtherInitXItmShId = lngResult
        End Get
        Set(Value As Long)
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings" +
                                     "/html-pages/access"), IXMLDOMElement), "init-xitm-shd-id", CStr(Value))
            Changed = True
        End Set
    End Property

    Public Property CreatingDADStartNumber() As Integer
        Get
            Dim intResult As Integer

            ' Prefixing "0" lets empty text parse as zero, so "" becomes 0 and then 1, while "25"
            ' becomes "025" and then 25. The start-number element must exist, because .text is
            ' read directly.
            intResult = CInt("0" & mobjXMLAppSets.selectSingleNode(
             "/application_settings/creating-dad/start-number").text)
            If intResult <= 0 Then
                intResult = 1
            End If
            CreatingDADStartNumber = intResult
        End Get
        Set(Value As Integer)
            mobjXMLAppSets.selectSingleNode(
             "/application_settings/creating-dad/start-number").text = CStr(Value)
            Changed = True
        End Set
    End Property

    Public Property CreatingDADMaxCharLength() As Integer
        Get
            Dim intResult As Integer

            ' By the same "0" prefix rule, empty or zero text yields 127 here.
            intResult = CInt("0" & mobjXMLAppSets.selectSingleNode(
             "/application_settings/creating-dad/max-char-length").text)
            If intResult <= 0 Then
                intResult = 127
            End If
            CreatingDADMaxCharLength = intResult
        End Get
        Set(Value As Integer)
            mobjXMLAppSets.selectSingleNode(
             "/application_settings/creating-dad/max-char-length").text = CStr(Value)
            Changed = True
        End Set
    End Property

    Public Property CreatingDADMaxVarcLength() As Integer
        Get
            Dim intResult As Integer

            ' Empty or zero text yields 255.
            intResult = CInt("0" & mobjXMLAppSets.selectSingleNode(
             "/application_settings/creating-dad/max-varc-length").text)
            If intResult <= 0 Then
                intResult = 255
            End If
            CreatingDADMaxVarcLength = intResult
        End Get
        Set(Value As Integer)
            mobjXMLAppSets.selectSingleNode(
             "/application_settings/creating-dad/max-varc-length").text = CStr(Value)
            Changed = True
        End Set
    End Property

    Public Property CreatingDADMaxDbNameLen() As Integer
        Get
            Dim intResult As Integer

            ' The text is read through GetChildNdText on the creating-dad element, and empty or
            ' zero values fall back to 120.
            intResult = CInt("0" & rpU.GetChildNdText(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings/creating-dad"), IXMLDOMElement),
             "max-db-name-length"))
            If intResult <= 0 Then
                intResult = 120
            End If
            CreatingDADMaxDbNameLen = intResult
        End Get
        Set(Value As Integer)
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings" +
                "/creating-dad"), IXMLDOMElement), "max-db-name-length", CStr(Value))
            Changed = True
        End Set
    End Property

    Public Property CreatingDADFxnSrvType() As Short
        Get
            Dim shoResult As Short

            ' The Integer from CInt is narrowed into a Short. Empty or zero text falls back to
            ' glbFxnMarshaller.
            shoResult = CInt("0" & rpU.GetChildNdText(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings/creating-dad"), IXMLDOMElement),
             "fxn-server-type"))
            If shoResult <= 0 Then
                shoResult = glbFxnMarshaller
            End If
            CreatingDADFxnSrvType = shoResult
        End Get
        Set(Value As Short)
            rpU.SetChildNdText(CType(mobjXMLAppSets.selectSingleNode("/application_settings/" +
                "creating-dad"), IXMLDOMElement), "fxn-server-type", CStr(Value))
            Changed = True
        End Set
    End Property

    Public Property CreatingDADMaxTextLength() As Integer
        Get
            Dim intResult As Integer

            ' Empty or zero text yields 4000, and the max-text-length element must already exist
            ' for both the read and the write.
            intResult = CInt("0" & mobjXMLAppSets.selectSingleNode(
             "/application_settings/creating-dad/max-text-length").text)
            If intResult <= 0 Then
                intResult = 4000
            End If
            CreatingDADMaxTextLength = intResult
        End Get
        Set(Value As Integer)
            mobjXMLAppSets.selectSingleNode(
             "/application_settings/creating-dad/max-text-length").text = CStr(Value)
            Changed = True
        End Set
    End Property

    Public Property CreatingDADInsBefTabName() As String
        Get
            ' The table name is kept as child text of creating-dad and returned without a default.
            Return (rpU.GetChildNdText(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings/creating-dad"), IXMLDOMElement),
             "ins-bef-tab-name"))
        End Get
        Set(Value As String)
            rpU.SetChildNdText(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings/creating-dad"), IXMLDOMElement),
             "ins-bef-tab-name", Value)
            Changed = True
        End Set
    End Property

    Public Property CreatingDADInsAftTabName() As String
        Get
            ' This mirrors CreatingDADInsBefTabName with the child element ins-aft-tab-name.
            Return (rpU.GetChildNdText(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings/creating-dad"), IXMLDOMElement),
             "ins-aft-tab-name"))
        End Get
        Set(Value As String)
            rpU.SetChildNdText(CType(
             mobjXMLAppSets.selectSingleNode("/application_settings/creating-dad"), IXMLDOMElement),
             "ins-aft-tab-name", Value)
            Changed = True
        End Set
    End Property

    Public Property InitTextIcon() As String
        Get
            Dim strResult As String

            ' Empty text is reported as "text.png". Only the returned value changes, and the
            ' document keeps the empty text.
            strResult = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/text/icon")
            If strResult = "" Then
                strResult = "text.png"
            End If
            InitTextIcon = strResult
        End Get
        Set(Value As String)
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/text/icon").text = Value
            Changed = True
        End Set
    End Property

    Public Property InitTextConcept() As String
        Get
            Dim strResult As String

            ' An empty concept is reported as "form" without changing the stored text.
            strResult = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/text/concept")
            If strResult = "" Then
                strResult = "form"
            End If
            InitTextConcept = strResult
        End Get
        Set(Value As String)
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/text/concept").text = Value
            Changed = True
        End Set
    End Property

    Public Property InitTextStyle() As String
        Get
            Dim strResult As String

            ' An empty style is reported as "text". The setter below assigns directly, so
            ' initial-properties/text/style must already exist.
            strResult = rpU.GetRootChildNdText(mobjXMLAppSets, "initial-properties/text/style")
            If strResult = "" Then
                strResult = "text"
            End If
            InitTextStyle = strResult
        End Get
        Set(Value As String)
            mobjXMLAppSets.selectSingleNode("/application_settings/initial-properties/text/style").text = Value
            Changed = True
        End Set
    End Property

End Class
