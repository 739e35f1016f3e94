' Keeps an application-settings XML document (mobjXMLAppSets) and offers lookup, add, change and
' remove operations on its branches, server-config settings and intra-settings. Two more
' documents, local stored values and action sortings, are loaded lazily into cached CdatXML
' objects. Each of these has its own change flag and a ProposalSave method that writes only when
' something is pending. Edits to the main document set mblnChanged instead. Container elements are
' created on first access. Option Compare Text makes every string comparison here
' case-insensitive, so "CS" equals "cs" and "TRUE" equals "true".
Option Compare Text

Partial Friend Class CdatAppSets

#Region "Private (common) data together with separate init"
#End Region

#Region "Applications as server"
    ''' <summary>
    ''' Returns the existing branch when the code is already present, leaving its no attribute as it
    ''' was. For example, BranchAdd("A", 3) after an "A" with no=1 returns that element and no stays
    ''' 1. Only the code is checked for duplicates, not the number. Returns Nothing when no document
    ''' is loaded, the code is empty or the number is below 1.
    ''' </summary>
    Public Function BranchAdd(ByVal strCode As String, ByVal intNo As Long) As MSXML2.IXMLDOMElement
        BranchAdd = Nothing
        If mobjXMLAppSets Is Nothing Then Exit Function
        If strCode = "" Then Exit Function
        If intNo < 1 Then Exit Function
        With mobjXMLAppSets
            If .selectSingleNode("/*/branches") Is Nothing Then rpU.InsertElm(mobjXMLAppSets.documentElement, "branches", False, Nothing, "", False)
            BranchAdd = Me.BranchGet(strCode)
            If Not BranchAdd Is Nothing Then Exit Function
            BranchAdd = rpU.InsertElm(.selectSingleNode("/*/branches"), "branch", False, Nothing, "", False)
            If Not BranchAdd Is Nothing Then
                BranchAdd.setAttribute("no", CStr(intNo))
                BranchAdd.setAttribute("code", strCode)
            End If
            ' Runs whenever a new branch was attempted, even if InsertElm returned Nothing.
            mblnChanged = True
        End With
    End Function
    ''' <summary>
    ''' Overloaded by parameter type: the String version matches the code attribute and the Long
    ''' version matches the no attribute. Returns True only when an element was found and detached.
    ''' </summary>
    Public Function BranchRemove(ByVal strCode As String) As Boolean
        Dim objNode As MSXML2.IXMLDOMElement = Me.BranchGet(strCode)
        BranchRemove = False
        If objNode Is Nothing Then Exit Function
        objNode.parentNode.removeChild(objNode)
        mblnChanged = True
        BranchRemove = True
    End Function
    Public Function BranchRemove(ByVal intNo As Long) As Boolean
        Dim objNode As MSXML2.IXMLDOMElement = Me.BranchGet(intNo)
        BranchRemove = False
        If objNode Is Nothing Then Exit Function
        objNode.parentNode.removeChild(objNode)
        mblnChanged = True
        BranchRemove = True
    End Function
    ''' <summary>
    ''' Returns the first branch whose code attribute matches. Any error raised inside the query is
    ''' swallowed, so the caller gets Nothing. This covers an unloaded document or a code containing
    ''' an apostrophe, which makes the expression invalid.
    ''' </summary>
    Public Function BranchGet(ByVal strCode As String) As MSXML2.IXMLDOMElement
        BranchGet = Nothing
        Try
            BranchGet = mobjXMLAppSets.selectSingleNode("/*/branches/branch[@code='" & strCode & "']")
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Reads the separate branches-history list, not the live list that BranchAdd and BranchRemove
    ''' edit.
    ''' </summary>
    Public Function BranchHistoryGet(ByVal strCode As String) As MSXML2.IXMLDOMElement
        BranchHistoryGet = Nothing
        Try
            BranchHistoryGet = mobjXMLAppSets.selectSingleNode("/*/branches-history/branch[@code='" & strCode & "']")
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' The number is compared as text, so no='7' matches 7 but '07' does not. BranchAdd writes
    ''' CStr(intNo), so numbers it creates always match.
    ''' </summary>
    Public Function BranchGet(ByVal intNo As Long) As MSXML2.IXMLDOMElement
        BranchGet = Nothing
        Try
            BranchGet = mobjXMLAppSets.selectSingleNode("/*/branches/branch[@no='" & intNo & "']")
        Catch ex As Exception
        End Try
    End Function
    Public Function BranchHistoryGet(ByVal intNo As Long) As MSXML2.IXMLDOMElement
        BranchHistoryGet = Nothing
        Try
            BranchHistoryGet = mobjXMLAppSets.selectSingleNode("/*/branches-history/branch[@no='" & intNo & "']")
        Catch ex As Exception
        End Try
    End Function

#End Region

#Region "Data sources"
    ''' <summary>
    ''' Builds and saves a "prot-ws-list" document with one pd:application per application. Each
    ''' application holds pd:service and pd:schema children, each naming its protocol file. For
    ''' application "crm" and service "v2", the file name is "ws-crm-v2-protocol.xml". On a create
    ''' or save failure, a message box is shown and Nothing is returned.
    ''' </summary>
    Public Function ExportProtocolList() As CdatXML
        Dim objSvcList As CdatXML = New CdatXML
        With objSvcList
            If Not .SetAsNew("prot-ws-list", "", "", 0, "", False) Then
                MsgBox("Nepodařilo se založit seznam služeb jiných aplikací." & objSvcList.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
                objSvcList = Nothing
                Exit Function
            End If
            ' Maps the pd prefix for XPath selections on this document to rpData.NsActProtD.
            objSvcList.DOM.setProperty("SelectionNamespaces", "xmlns:pd='" & rpData.NsActProtD & "'")
            Dim argAppList() As String = GetApplicationListForProtocol()
            Dim lngAppIndx As Long
            Dim objElmAppl As MSXML2.IXMLDOMElement
            Dim argVerzList() As String
            Dim lngVerzIndx As Long
            Dim objElmVerz As MSXML2.IXMLDOMElement
            ' Bounds come from UBound, so a list with upper bound -1 produces no entries.
            For lngAppIndx = 0 To UBound(argAppList)
                objElmAppl = rpU.InsertElm(objSvcList.DocumentElement, "pd:application", False, Nothing, "", True)
                objElmAppl.setAttribute("name", argAppList(lngAppIndx))
                argVerzList = GetAppServiceList(argAppList(lngAppIndx))
                For lngVerzIndx = 0 To UBound(argVerzList)
                    objElmVerz = rpU.InsertElm(objElmAppl, "pd:service", False, Nothing, "", True)
                    objElmVerz.setAttribute("name", argVerzList(lngVerzIndx))
                    objElmVerz.setAttribute("protocol-file", "ws-" & argAppList(lngAppIndx) & "-" & argVerzList(lngVerzIndx) & "-protocol.xml")
                Next lngVerzIndx
                argVerzList = GetAppProtList(argAppList(lngAppIndx), "")
                For lngVerzIndx = 0 To UBound(argVerzList)
                    objElmVerz = rpU.InsertElm(objElmAppl, "pd:schema", False, Nothing, "", True)
                    objElmVerz.setAttribute("name", argVerzList(lngVerzIndx))
                    objElmVerz.setAttribute("protocol-file", "sch-" & argAppList(lngAppIndx) & "-" & argVerzList(lngVerzIndx) & "-protocol.xml")
                    ' Unlike services, each schema also records its element name, looked up per
                    ' application and schema.
                    objElmVerz.setAttribute("element", GetAppProtElemName(argAppList(lngAppIndx), argVerzList(lngVerzIndx), ""))
                Next lngVerzIndx
            Next lngAppIndx
            ' Saves with default arguments; on failure the built document is discarded and nothing
            ' is returned.
            If Not .Save("", "", "", 0, "", False) Then
                MsgBox("Nepodařilo se uložit nově založený seznam služeb jiných aplikací." & objSvcList.RpError.Description, MsgBoxStyle.OkOnly, rpData.Caption)
                objSvcList = Nothing
                Exit Function
            End If
        End With
        ExportProtocolList = objSvcList
    End Function
#End Region

#Region "Sever config (aka process settings) and intra settings"
    ''' <summary>
    ''' Returns Nothing until the settings are loaded. Creating a missing server-config container
    ''' does not set mblnChanged, so an empty container alone does not mark the settings as changed.
    ''' </summary>
    Public ReadOnly Property SrvCfgDataElem() As MSXML2.IXMLDOMElement
        Get
            SrvCfgDataElem = Nothing
            If Not mblnLoaded Then Exit Property
            SrvCfgDataElem = mobjXMLAppSets.selectSingleNode("/*/server-config")
            If SrvCfgDataElem Is Nothing Then SrvCfgDataElem = rpU.InsertElm(mobjXMLAppSets.documentElement, "server-config", False, Nothing, "", False)
        End Get
    End Property

    ''' <summary>
    ''' When intra-settings is missing, the template text in mstrIntraSettsXML is parsed in a
    ''' separate DOM and its root is appended to the settings document. A later call finds that
    ''' element only if the template's root is named intra-settings.
    ''' </summary>
    Public ReadOnly Property IntrCfgDataElem() As MSXML2.IXMLDOMElement
        Get
            Dim objXDD As MSXML2.DOMDocument60
            IntrCfgDataElem = Nothing
            If Not mblnLoaded Then Exit Property
            IntrCfgDataElem = mobjXMLAppSets.selectSingleNode("/*/intra-settings")
            If IntrCfgDataElem Is Nothing Then
                objXDD = New MSXML2.DOMDocument60
                objXDD.async = False
                objXDD.loadXML("<?xml version='1.0' encoding='utf-8'?>" & mstrIntraSettsXML)
                IntrCfgDataElem = mobjXMLAppSets.documentElement.appendChild(objXDD.documentElement)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Writes a languages document with one language element per code from the customer's language
    ''' list. Four codes get readable labels; any other code is used as its own label, so "pl" gets
    ''' label "pl". An empty strDestin saves to the default location, otherwise SaveAs writes to
    ''' that path.
    ''' </summary>
    Public Function SaveSeparateLanguagesFile(Optional ByRef strDestin As String = "") As Boolean
        Dim objFlLangs As CdatXML = New CdatXML
        With rpSettings.AppSettings
            Dim argLangs() As String = .BasicCustomerGetAppLangList(True)
            Dim objLang As MSXML2.IXMLDOMElement
            Dim lngLgNum As Long
            Call objFlLangs.SetAsNew("sh-langs", "", "", 0, "", False)
            ' Replaces whatever SetAsNew produced with a fresh languages root, so the saved root
            ' is always "languages".
            objFlLangs.DOM.loadXML("<?xml version='1.0' encoding='utf-8'?><languages/>")
            For lngLgNum = 0 To UBound(argLangs)
                objLang = rpU.InsertElm(objFlLangs.DocumentElement, "language", False, Nothing, "", False)
                objLang.setAttribute("code", argLangs(lngLgNum))
                ' The array entry is overwritten with its label only after the code attribute has
                ' been written from it.
                Select Case argLangs(lngLgNum)
                    Case "cs" : argLangs(lngLgNum) = "Česky"
                    Case "en" : argLangs(lngLgNum) = "English"
                    Case "de" : argLangs(lngLgNum) = "Deutche"
                    Case "sk" : argLangs(lngLgNum) = "Slovensky"
                End Select
                objLang.setAttribute("label", argLangs(lngLgNum))
            Next lngLgNum
            If strDestin = "" Then Return objFlLangs.Save("", "", "", 0, "", False) Else Return objFlLangs.SaveAs(strDestin)
        End With
    End Function

    ''' <summary>
    ''' Deep-clones every child element of intra-settings under a new settings-file root, so the
    ''' main settings document is left untouched. Reading IntrCfgDataElem may first add
    ''' intra-settings from its template. On a failed save, the file object's error is copied to
    ''' mobjError.
    ''' </summary>
    Public Function SaveSeparateIntraSetts(Optional ByRef strDestin As String = "") As Boolean
        Dim objFlIntras As CdatXML = New CdatXML
        Call objFlIntras.SetAsNew("sh-setts", "", "", 0, "", False)
        Call objFlIntras.AppendNewDocElement("settings-file")
        Dim lngSetts As Long
        Dim objSetts As MSXML2.IXMLDOMNodeList
        objSetts = Me.IntrCfgDataElem.selectNodes("*")
        For lngSetts = 0 To objSetts.length - 1
            objFlIntras.DocumentElement.appendChild(objSetts(lngSetts).cloneNode(True))
        Next lngSetts
        If strDestin = "" Then SaveSeparateIntraSetts = objFlIntras.Save("", "", "", 0, "", False) Else SaveSeparateIntraSetts = objFlIntras.SaveAs(strDestin)
        If Not SaveSeparateIntraSetts Then
            mobjError.AdoptContent(objFlIntras.RpError)
        End If
    End Function

    ''' <summary>
    ''' Finds a setting by its name attribute under server-config. With blnAddIfMissing, it creates
    ''' the setting with value strDefaultVal, but creation alone does not set mblnChanged.
    ''' </summary>
    Public Function SrvCfgGetSettingElem(ByVal strSettName As String, Optional ByVal blnAddIfMissing As Boolean = False, Optional ByVal strDefaultVal As String = "") As MSXML2.IXMLDOMElement
        SrvCfgGetSettingElem = Nothing
        If Not mblnLoaded Then Exit Function
        If strSettName = "" Then Exit Function
        SrvCfgGetSettingElem = SrvCfgDataElem.selectSingleNode("setting[@name='" & strSettName & "']")
        If blnAddIfMissing And SrvCfgGetSettingElem Is Nothing Then
            SrvCfgGetSettingElem = rpU.InsertElm(SrvCfgDataElem, "setting", False, Nothing, "", False)
            SrvCfgGetSettingElem.setAttribute("name", strSettName)
            SrvCfgGetSettingElem.setAttribute("value", strDefaultVal)
        End If
    End Function

    ''' <summary>
    ''' A setting is on when it exists and its off attribute is not "true". A missing setting counts
    ''' as off.
    ''' </summary>
    Public Function SrvCfgIsSettingOn(ByRef strSettName As String) As Boolean
        Dim objSetNode As MSXML2.IXMLDOMElement
        objSetNode = SrvCfgGetSettingElem(strSettName)
        SrvCfgIsSettingOn = False
        If objSetNode Is Nothing Then Exit Function
        SrvCfgIsSettingOn = Not (rpU.GetAttribute(objSetNode, "off") = "true")
    End Function

    ''' <summary>
    ''' Reads the value without creating the setting.
    ''' </summary>
    Public Function SrvCfgGetSettingValue(ByRef strSettName As String) As String
        SrvCfgGetSettingValue = rpU.GetAttribute(SrvCfgGetSettingElem(strSettName), "value")
    End Function

    Public Function SrvCfgSetSettingValue(ByRef strSettName As String, ByRef strSettValue As String) As Boolean
        Dim objSetNode As MSXML2.IXMLDOMElement
        objSetNode = SrvCfgGetSettingElem(strSettName, True)
        SrvCfgSetSettingValue = False
        If objSetNode Is Nothing Then Exit Function
        SrvCfgSetSettingValue = True
        If rpU.GetAttribute(objSetNode, "value") = strSettValue Then Exit Function
        mblnChanged = True
        objSetNode.setAttribute("value", strSettValue)
    End Function

    ''' <summary>
    ''' strSettXRef is an XPath evaluated relative to the intra-settings element, for example
    ''' "mail/server". An invalid expression gives Nothing.
    ''' </summary>
    Public Function IntrCfgGetSettingNode(ByRef strSettXRef As String) As MSXML2.IXMLDOMNode
        Try
            IntrCfgGetSettingNode = Me.IntrCfgDataElem.selectSingleNode(strSettXRef)
        Catch ex As Exception
            IntrCfgGetSettingNode = Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns the node's text, including descendant text. A missing node and an empty node both
    ''' give "".
    ''' </summary>
    Public Function IntrCfgGetSettingValue(ByRef strSettXRef As String) As String
        Dim objSetNode As MSXML2.IXMLDOMNode
        IntrCfgGetSettingValue = ""
        objSetNode = Me.IntrCfgGetSettingNode(strSettXRef)
        If objSetNode Is Nothing Then Exit Function
        IntrCfgGetSettingValue = objSetNode.text
    End Function
    ''' <summary>
    ''' Unlike SrvCfgSetSettingValue, a missing node is never created and the call returns False.
    ''' Assigning text replaces the node's children with that text.
    ''' </summary>
    Public Function IntrCfgSetSettingValue(ByRef strSettXRef As String, ByRef strSettValue As String) As Boolean
        Dim objSetNode As MSXML2.IXMLDOMNode
        objSetNode = Me.IntrCfgGetSettingNode(strSettXRef)
        IntrCfgSetSettingValue = False
        If objSetNode Is Nothing Then Exit Function
        IntrCfgSetSettingValue = True
        If objSetNode.text = strSettValue Then Exit Function
        mblnChanged = True
        objSetNode.text = strSettValue
    End Function

    ''' <summary>
    ''' Removing a setting that does not exist changes nothing and leaves mblnChanged as it was.
    ''' </summary>
    Public Sub SrvCfgRemoveSetting(ByRef strSettName As String)
        Dim objSetNode As MSXML2.IXMLDOMElement
        objSetNode = SrvCfgGetSettingElem(strSettName)
        If objSetNode IsNot Nothing Then
            objSetNode.parentNode.removeChild(objSetNode)
            mblnChanged = True
        End If
    End Sub

    Private ReadOnly Property UpdateListDestin() As String
        Get
            ' The path is the replication versions folder joined with the update-list file name by
            ' a backslash.
            Return Me.BasicReplicFoldersVersions & "\" & rpSettings.System_Renamed.FlSystemUpdatesList
        End Get
    End Property

    ''' <summary>
    ''' The on state is stored as the absence of the off attribute. mblnChanged is set when the
    ''' current off-or-missing state equals the requested on state. An existing setting switched off
    ''' gets off="true". A missing setting switched off is not created. Switching on creates the
    ''' setting if needed and removes any off attribute.
    ''' </summary>
    Public Sub SrvCfgSwitchSetting(ByRef strSettName As String, ByVal blnON As Boolean)
        Dim objSetNode As MSXML2.IXMLDOMElement
        objSetNode = SrvCfgGetSettingElem(strSettName)
        If (rpU.GetAttribute(objSetNode, "off") = "true" Or objSetNode Is Nothing) = blnON Then mblnChanged = True
        If objSetNode Is Nothing And blnON Then objSetNode = SrvCfgGetSettingElem(strSettName, True)
        If objSetNode Is Nothing Then Exit Sub
        ' Both IIf branches are evaluated. When switching on, off is briefly set to "false" and
        ' then removed on the next line.
        objSetNode.setAttribute("off", IIf(blnON, "false", "true"))
        If blnON Then objSetNode.removeAttribute("off")
    End Sub

    Public Function InstallServerProgram() As Boolean
        ' Delegates the install of the "server" folder into the server program folder to the
        ' updater.
        InstallServerProgram = RpTransfer.rpUpdater.InstallFolder("server", Me.BasicServerFoldersProgram, True, "no")
    End Function

    ''' <summary>
    ''' Makes sure the insts-cfg text file lists the current instance name on its own line. If the
    ''' file is already listed, the function returns True without saving. The return variable first
    ''' serves as a "loaded with content" flag and is overwritten by the result of Save.
    ''' </summary>
    Public Function MakeInstancesCfgFileByAppSettings() As Boolean
        Dim objInstsList As CdatTXT = New CdatTXT
        Dim arg_insts() As String
        Dim lngI As Long
        With objInstsList
            MakeInstancesCfgFileByAppSettings = .Load("insts-cfg", "", "", "", False, False)
            If MakeInstancesCfgFileByAppSettings Then
                ' Whitespace-only content is treated like a failed load, so the file is started
                ' fresh with just the name.
                If Trim(.Content) = "" Then MakeInstancesCfgFileByAppSettings = False
            End If
            If Not MakeInstancesCfgFileByAppSettings Then
                .SetAsNew("insts-cfg", "", "", "")
                .Content = Me.BasicServerFoldersSrvInstcName
            Else
                ' Lines are split on CRLF. Each line is compared as a whole, case-insensitively.
                arg_insts = Split(.Content, vbNewLine, -1, CompareMethod.Text)
                For lngI = 0 To UBound(arg_insts)
                    If arg_insts(lngI) = Me.BasicServerFoldersSrvInstcName Then
                        MakeInstancesCfgFileByAppSettings = True
                        Exit Function
                    End If
                Next
                ' For "a" CRLF "b" CRLF, the name is appended directly after the final line break.
                ' Without a trailing CRLF, AddLine is used.
                If Right(.Content, 2) = vbNewLine Then .Content = .Content & Me.BasicServerFoldersSrvInstcName Else .AddLine(Me.BasicServerFoldersSrvInstcName)
            End If
            Return .Save("", "", "", "", "", "")
        End With
    End Function

    ''' <summary>
    ''' Transforms the whole settings document with the "syst-make-vdd-temp" stylesheet and saves
    ''' the result as &lt;instance&gt;.vdd in the server program folder. A load failure copies the
    ''' loader's error to mobjError. A transform or save exception records a generic error. Both
    ''' cases return False.
    ''' </summary>
    Public Function MakeVddFileByAppSettings() As Boolean
        Dim objCfgXML As CdatXML = New CdatXML
        Dim objVddXML As MSXML2.DOMDocument60
        objCfgXML = New CdatXML
        With objCfgXML
            If Not .Load("syst-make-vdd-temp", "", "", 0, "", False, False) Then
                mobjError.AdoptContent(objCfgXML.RpError)
                Return False
            End If
            objVddXML = New MSXML2.DOMDocument60
            objVddXML.async = False
            ' Sets XPath as the selection language on the output document.
            objVddXML.setProperty("SelectionLanguage", "XPath")
            Try
                RpTransfer.TransformDomToObject(mobjXMLAppSets, objCfgXML.DOM, objVddXML)
                objVddXML.save(Me.BasicServerFoldersProgram & "\" & Me.InstanceNameOrDefault & ".vdd")
            Catch ex As Exception
                mobjError.AdoptContent(RpTransfer.bdGenerateError001("Config to VDD transform or load error."))
                Return False
            End Try
        End With
        Return True
    End Function

    ''' <summary>
    ''' MakeInstancesCfgFileByAppSettings uses the raw instance name, so the default given here
    ''' applies only to the .vdd file name.
    ''' </summary>
    Public ReadOnly Property InstanceNameOrDefault() As String
        Get
            InstanceNameOrDefault = Me.BasicServerFoldersSrvInstcName
            ' With no instance name configured, the default names the .vdd file. For example, the
            ' file becomes "alvaro.vdd" in the server program folder.
            If InstanceNameOrDefault = "" Then InstanceNameOrDefault = "alvaro"
        End Get
    End Property
#End Region

#Region "CDEF, Local store values (aka LSV)"
    ''' <summary>
    ''' Drops the cached document and the pending flag. The next LsvRegsElem reloads it from file,
    ''' and any unsaved changes are lost.
    ''' </summary>
    Public Sub LsvRegsInit()
        mobjLsvRegs = Nothing
        mblnLsvRegsChgd = False
    End Sub
    ''' <summary>
    ''' Loads "syst-lsv-regs", or creates it with a cxd:definition root, and caches the result.
    ''' Returns the root's first child, whatever its name, and adds cxd:local-stored-values when the
    ''' root has no children. Lookups by name use absolute paths, so they do not depend on the
    ''' returned element.
    ''' </summary>
    Public ReadOnly Property LsvRegsElem() As MSXML2.IXMLDOMElement
        Get
            If mobjLsvRegs Is Nothing Then
                mobjLsvRegs = New CdatXML
                With mobjLsvRegs
                    If Not .Load("syst-lsv-regs", "", "", 0, "", False, False) Then
                        If Not .SetAsNew("syst-lsv-regs", "", "", 0, "", False) Then
                            ' Clearing the cache on failure makes the next access try again.
                            mobjLsvRegs = Nothing
                            LsvRegsElem = Nothing
                            Exit Property
                        End If
                        .InsertDocumentElement("cxd:definition", rpData.NsBrimeriaDef)
                    End If
                    .DOM.setProperty("SelectionNamespaces", "xmlns:cxd='" & rpData.NsBrimeriaDef & "'")
                End With
            End If
            LsvRegsElem = mobjLsvRegs.DocumentElement.firstChild
            If LsvRegsElem Is Nothing Then LsvRegsElem = rpU.InsertElm(mobjLsvRegs.DocumentElement, "cxd:local-stored-values", False, Nothing, rpData.NsBrimeriaDef, False)
        End Get
    End Property

    ''' <summary>
    ''' Writes only when changes are pending. The flag stays True if the save fails. Returns True
    ''' when nothing is left pending, so an unchanged document returns True without writing.
    ''' </summary>
    Public Function LsvRegsProposalSave() As Boolean
        If mblnLsvRegsChgd Then mblnLsvRegsChgd = Not mobjLsvRegs.Save("syst-lsv-regs", "", "", 0, "", False)
        Return Not mblnLsvRegsChgd
    End Function

    Private Function LsvRegsGetXPthByMode(Optional ByVal blnMainNdOnly As Boolean = False) As String
        ' With the default argument, the path is
        ' "/cxd:definition/cxd:local-stored-values/cxd:value". With True, it stops at the
        ' container.
        Return "/cxd:definition/cxd:local-stored-values" & IIf(Not blnMainNdOnly, "/cxd:value", "")
    End Function
    ''' <summary>
    ''' Returns only the values with a non-empty name.
    ''' </summary>
    Public Function LsvRegsNodeList() As MSXML2.IXMLDOMNodeList
        ' The XPath is absolute, so the context element does not matter. The document root must be
        ' cxd:definition in the NsBrimeriaDef namespace, or nothing matches. The filter keeps only
        ' values whose name attribute is not empty.
        Return Me.LsvRegsElem.selectNodes(Me.LsvRegsGetXPthByMode() & "[@name[.!='']]")
    End Function

    ''' <summary>
    ''' An empty name returns Nothing without querying. Query errors are swallowed.
    ''' </summary>
    Public Function LsvRegsGetNodeByName(ByVal strName As String) As MSXML2.IXMLDOMElement
        Try
            If strName = "" Then
                LsvRegsGetNodeByName = Nothing
            Else
                LsvRegsGetNodeByName = Me.LsvRegsElem.selectSingleNode(Me.LsvRegsGetXPthByMode() & "[@name='" & strName & "']")
            End If
        Catch ex As Exception
            LsvRegsGetNodeByName = Nothing
        End Try
    End Function

    ''' <summary>
    ''' An existing value is returned unchanged and the property arguments are ignored. Otherwise a
    ''' new cxd:value is added to the container and the document is marked changed. An empty name
    ''' also adds a value, which LsvRegsNodeList then leaves out.
    ''' </summary>
    Public Function LsvRegsAdd(ByVal strName As String, Optional ByVal strPropName As String = "", Optional ByVal strPropValue As String = "") As MSXML2.IXMLDOMElement
        LsvRegsAdd = Me.LsvRegsGetNodeByName(strName)
        If LsvRegsAdd Is Nothing Then
            LsvRegsAdd = rpU.InsertElm(Me.LsvRegsElem.selectSingleNode(Me.LsvRegsGetXPthByMode(True)), "cxd:value", False, Nothing, rpData.NsBrimeriaDef, False)
            If LsvRegsAdd Is Nothing Then Exit Function
            LsvRegsAdd.setAttribute("name", strName)
            If strPropName <> "" Then LsvRegsAdd.setAttribute(strPropName, strPropValue)
            mblnLsvRegsChgd = True
        End If
    End Function

    ''' <summary>
    ''' Creates the value or updates one attribute. An empty strPropValue removes the attribute.
    ''' Because of Option Compare Text, changing "red" to "Red" counts as equal and writes nothing.
    ''' </summary>
    Public Function LsvRegsSetByName(ByVal strName As String, Optional ByVal strPropName As String = "", Optional ByVal strPropValue As String = "") As MSXML2.IXMLDOMElement
        LsvRegsSetByName = Me.LsvRegsGetNodeByName(strName)
        If LsvRegsSetByName Is Nothing Then
            LsvRegsSetByName = Me.LsvRegsAdd(strName, strPropName, strPropValue)
        Else
            If rpU.GetAttribute(LsvRegsSetByName, strPropName) = strPropValue Then Exit Function
            LsvRegsSetByName.setAttribute(strPropName, strPropValue)
            If strPropValue = "" Then LsvRegsSetByName.removeAttribute(strPropName)
        End If
        ' Reached both after adding and after an actual update.
        mblnLsvRegsChgd = True
    End Function

    Public Sub LsvRegsRemoveByName(ByVal strName As String)
        Dim objItemNode As MSXML2.IXMLDOMElement
        objItemNode = Me.LsvRegsGetNodeByName(strName)
        If objItemNode Is Nothing Then Exit Sub
        objItemNode.parentNode.removeChild(objItemNode)
        mblnLsvRegsChgd = True
    End Sub

    ''' <summary>
    ''' An empty new name, or one equal to the old name apart from case, leaves everything
    ''' unchanged.
    ''' </summary>
    Public Sub LsvRegsChangeName(ByVal strOrigName As String, ByVal strNewName As String)
        Dim objItemNode As MSXML2.IXMLDOMElement
        If strNewName = "" Then Exit Sub
        If strNewName = strOrigName Then Exit Sub
        objItemNode = LsvRegsGetNodeByName(strOrigName)
        If objItemNode Is Nothing Then Exit Sub
        objItemNode.setAttribute("name", strNewName)
        mblnLsvRegsChgd = True
    End Sub

    Public Function LsvRegsGetValueByName(ByVal strName As String, ByVal strPropName As String) As String
        ' Reads the attribute without creating the value.
        LsvRegsGetValueByName = rpU.GetAttribute(Me.LsvRegsGetNodeByName(strName), strPropName)
    End Function

    ''' <summary>
    ''' Saves locally first when changes are pending. If that fails, it returns False without
    ''' uploading. It then copies the document to brimeria-custom under the server folder, and on
    ''' failure copies the error to mobjError.
    ''' </summary>
    Public Function LsvRegsUpload() As Boolean
        If Not Me.LsvRegsProposalSave() Then Exit Function
        LsvRegsUpload = mobjLsvRegs.SaveAs(rpSettings.AppSettings.BasicServerFoldersSrvName & "/brimeria-custom/" & rpSettings.System_Renamed.FlSystemLsvRegs)
        If LsvRegsUpload Then Exit Function
        mobjError.AdoptContent(mobjLsvRegs.RpError)
    End Function

    Public ReadOnly Property LsvRegsChanged() As Boolean
        Get
            LsvRegsChanged = mblnLsvRegsChgd
        End Get
    End Property
#End Region

#Region "Action sets: Sortings list"
    ''' <summary>
    ''' Like LsvRegsInit, this drops the cached sortings document and discards any pending changes.
    ''' </summary>
    Public Sub ActSortsInit()
        mobjActSorts = Nothing
        mblnActSortsChgd = False
    End Sub
    ''' <summary>
    ''' Loads "syst-act-sorts", or creates it, registers the acs prefix for XPath, and returns the
    ''' document element.
    ''' </summary>
    Public ReadOnly Property ActSortsElem() As MSXML2.IXMLDOMElement
        Get
            If mobjActSorts Is Nothing Then
                mobjActSorts = New CdatXML
                With mobjActSorts
                    If Not .Load("syst-act-sorts", "", "", 0, "", False, False) Then
                        If Not .SetAsNew("syst-act-sorts", "", "", 0, "", False) Then
                            Return Nothing
                        End If
                    End If
                    mobjActSorts.DOM.setProperty("SelectionNamespaces", "xmlns:acs='" & rpData.NsActSrts & "'")
                End With
            End If
            Return mobjActSorts.DocumentElement
        End Get
    End Property
    ''' <summary>
    ''' Same rule as LsvRegsProposalSave: the save runs only when pending, the flag stays set on
    ''' failure, and True means nothing is left to save.
    ''' </summary>
    Public Function ActSortsProposalSave() As Boolean
        If mblnActSortsChgd Then mblnActSortsChgd = Not mobjActSorts.Save("syst-act-sorts", "", "", 0, "", False)
        Return Not mblnActSortsChgd
    End Function
#End Region

End Class
