' Keeps the application settings DOM and a separate updates-list XML file in step: the settings
' file is saved without its versions element, which goes to UpdateListDestin, and is then put back
' in memory. LoadVersionList reads that file, or builds a starter one after asking the user, and
' swaps its versions element into the settings DOM. SetRootTimeStamps records both paths and their
' file times on the root, and FileTimeStampCheck compares them later. The remaining members read
' and write customer data under basic/customer and basic/replicator-folders, setting Changed on
' each accepted write. Option Compare Text makes the file's = and Select Case string tests
' case-insensitive.
Option Compare Text

Partial Friend Class CdatAppSets






    '''<summary>Handles the updates lists in each version and stores it in the DOM</summary>
    Private Function LoadVersionList() As Boolean
        ' Returns True only when a valid updates list was loaded and its versions element was
        ' moved into the settings DOM; every other way out leaves the result False, with mobjError
        ' set, or its Number set to 0 when the user cancels.
        Dim objXMLAdd As New MSXML2.DOMDocument60

        Dim objXMLSlave As MSXML2.IXMLDOMElement

        Dim myFolderSelect As CdatFolderSelect

        Dim ynRes As DialogResult

        Dim strString As String

        LoadVersionList = False
        objXMLAdd.async = False
        ' A failed load offers Yes (build a new list), No (choose another versions folder and
        ' retry) or Cancel.
        If objXMLAdd.load(UpdateListDestin) = False Then
            ynRes = MsgBox(rpLang("frmAppSettsDetail", 52, 9, 1) & " - " _
                    & rpLang("CdatAppSets", 1, 2) & objXMLAdd.parseError.reason & UpdateListDestin & vbNewLine _
                    & vbNewLine & rpLang("CdatAppSets", 1, 3), MsgBoxStyle.YesNoCancel, rpData.Caption)
            If ynRes = DialogResult.Yes Then
                ' A second question chooses the template: Yes writes two version records, No
                ' writes one, and Cancel falls through to the exit below.
                ynRes = MsgBox(rpLang("CdatAppSets", 1, 5), MsgBoxStyle.YesNoCancel, rpData.Caption)
                If ynRes = DialogResult.Yes Then
                    'nakopiroval jsem jako template text ze souboru vytvoreneho rucne
                    objXMLAdd.loadXML("<?xml version='1.0' encoding='utf-8'?>" _
                            & "<updates-list>" _
                                & "<versions view-only-last='false' cloned='' cloned-xds=''>" _
                                    & "<version caption='Výchozí verze aplikace' major='01' minor='01' revision='01' create-time='' status='5' subfolder='ver01-01-01' location='' creator='main'/>" _
                                    & "<version caption='Vaše výchozí verze' major='01' minor='01' revision='02' create-time='' status='0' subfolder='ver01-01-02' location='' creator='main'/>" _
                                & "</versions>" _
                            & "</updates-list>")
                    rpU.MakeFolderWay(UpdateListDestin, , True)
                    ' SaveDOM's result is treated as error text; an empty string means the write
                    ' succeeded.
                    strString = rpU.SaveDOM(objXMLAdd, UpdateListDestin)
                    If strString <> "" Then
                        mobjError.AdoptContent(bdGenerateError006(strString))
                        Exit Function
                    End If
                ElseIf ynRes = DialogResult.No Then
                    objXMLAdd.loadXML("<?xml version='1.0' encoding='utf-8'?>" _
                            & "<updates-list>" _
                                & "<versions view-only-last='false' cloned='' cloned-xds=''>" _
                                    & "<version caption='Výchozí verze aplikace' major='01' minor='01' revision='01' create-time='' status='0' subfolder='ver01-01-01' location='' creator='main'/>" _
                                & "</versions>" _
                            & "</updates-list>")
                    rpU.MakeFolderWay(UpdateListDestin, , True)
                    strString = rpU.SaveDOM(objXMLAdd, UpdateListDestin)
                    If strString <> "" Then
                        mobjError.AdoptContent(bdGenerateError006(strString))
                        Exit Function
                    End If
                End If
            ElseIf ynRes = DialogResult.No Then
                myFolderSelect = New CdatFolderSelect
                myFolderSelect.SelectedFolder = BasicReplicFoldersVersions
                ' Cancelling the folder choice clears the error number, so the exit is not
                ' reported as a failure.
                If Not (myFolderSelect.ShowSpec(True)) Then
                    mobjError.Number = 0
                    Exit Function
                Else
                    BasicReplicFoldersVersions = myFolderSelect.SelectedFolder
                    ' Loading is retried on UpdateListDestin after BasicReplicFoldersVersions is
                    ' changed; a second failure is reported with the parser's reason and source
                    ' text.
                    If objXMLAdd.load(UpdateListDestin) = False Then
                        mobjError.AdoptContent(bdGenerateError001(rpLang("CdatAppSets", 1, 2) & objXMLAdd.parseError.reason & UpdateListDestin & vbNewLine & objXMLAdd.parseError.srcText))
                        Exit Function
                    End If
                End If
            End If
            ' Also catches a Cancel given to the second question in the Yes branch, because ynRes
            ' then holds that answer.
            If ynRes = DialogResult.Cancel Then
                mobjError.Number = 0
                Exit Function
            End If
        End If
        ' Because Not binds looser than =, the second test reduces to versions being missing, so a
        ' file is rejected when its root is not updates-list or it has no versions element.
        If objXMLAdd.documentElement.nodeName <> "updates-list" Or Not (objXMLAdd.selectSingleNode("/*/versions") Is Nothing) = False Then
            mobjError.AdoptContent(bdGenerateError006(rpLang("CdatAppSets", 1, 2) & UpdateListDestin & vbNewLine & vbNewLine & rpLang("CdatAppSets", 1, 2, 2)))
        Else
            ' Any versions element already in the settings DOM is removed first, so the root never
            ' ends up with two.
            objXMLSlave = mobjXMLAppSets.selectSingleNode("/*/versions")
            If Not objXMLSlave Is Nothing Then objXMLSlave.parentNode.removeChild(objXMLSlave)
            objXMLSlave = objXMLAdd.selectSingleNode("/*/versions")
            If Not objXMLSlave Is Nothing Then mobjXMLAppSets.documentElement.appendChild(objXMLSlave)
            ' Records the current file times of both files, which FileTimeStampCheck later
            ' compares against.
            SetRootTimeStamps(mstrFolderAndFile, UpdateListDestin)
            LoadVersionList = True
        End If
    End Function

    '''<summary>Saving into one file and updates list into next destination</summary>
    Public Sub Save(Optional ByRef strFolderAndFile As String = "")

        ' Temporary updates-list document that receives the versions element while the settings
        ' file is written.
        Dim objXMLAdd As New MSXML2.DOMDocument60
        Dim objXMLVersions As MSXML2.IXMLDOMElement
        Dim objXMLStamps As MSXML2.IXMLDOMElement
        Dim strString As String = ""

        ' Each save starts with no error, so one from an earlier save or upload is not reported
        ' again.
        mobjError = New CError

        If mobjXMLAppSets.documentElement Is Nothing Then
            mobjError.AdoptContent(bdGenerateError006(rpLang("RpTransfer", 1, 4) & " application-settings."))
            Exit Sub
        End If

        ' A shallow clone keeps only the root's attributes, so the four time-stamp attributes can
        ' be put back if writing fails.
        objXMLStamps = mobjXMLAppSets.documentElement.cloneNode(False)
        Try
            ' The stamps are taken off the root so they are not written into the settings file.
            rpU.RemoveAttribute(mobjXMLAppSets.documentElement, "file-time-stamp")
            rpU.RemoveAttribute(mobjXMLAppSets.documentElement, "upds-file-time-stamp")
            rpU.RemoveAttribute(mobjXMLAppSets.documentElement, "upds-file-destin-tt")
            rpU.RemoveAttribute(mobjXMLAppSets.documentElement, "file-destin-tt")
        Catch ex As Exception
        End Try

        ' Target path: the argument if given, else the path of the last save or load; with
        ' neither, the save stops with an error.
        If strFolderAndFile = "" Then
            If mstrFolderAndFile = "" Then
                mobjError.AdoptContent(bdGenerateError006(rpLang("CdatAppSets", 1, 1) & strString))
                Exit Sub
            End If
            strString = mstrFolderAndFile
        Else
            strString = strFolderAndFile
        End If
        ' Makes sure the folder part of the updates-list path exists before anything is written
        ' there.
        rpU.MakeFolderWay(rpU.GetFileNmAndWay(UpdateListDestin)(0))

        'merge instance data with update data
        BasicReplicFoldersSystem = rpData.WorkFolder
        objXMLAdd.async = False
        objXMLAdd.loadXML("<?xml version='1.0' encoding='utf-8'?>" _
        & "<updates-list/>")
        ' The versions element is appended to the temporary document, detaching it from the
        ' settings DOM so the settings file is saved without it; with no versions element, an
        ' empty one is created there.
        objXMLVersions = mobjXMLAppSets.selectSingleNode("/*/versions")
        If objXMLVersions Is Nothing Then
            objXMLVersions = rpU.InsertElm(objXMLAdd.documentElement, "versions")
        Else
            objXMLVersions = objXMLAdd.documentElement.appendChild(objXMLVersions)
        End If

        Try
            mobjXMLAppSets.save(strString)
            ' The updates list is written only when it holds at least one version element.
            If objXMLAdd.selectSingleNode("/*/versions[version]") Is Nothing = False Then objXMLAdd.save(UpdateListDestin)
            'StylesProposals
            StylesProposalSave()
            'ActSortsProposals
            ActSortsProposalSave()
            'LsvRegsProposals
            LsvRegsProposalSave()
        Catch ex As Exception
            mobjError.AdoptContent(bdGenerateError006(rpLang("CdatAppSets", 1, 1) & strString & vbNewLine & UpdateListDestin))
            ' On failure the versions element and the saved stamps are put back, so the in-memory
            ' DOM looks as it did before the save.
            If objXMLAdd.selectSingleNode("/*/versions[version]") Is Nothing = False Then mobjXMLAppSets.documentElement.appendChild(objXMLVersions)
            For Each objAttr As MSXML2.IXMLDOMAttribute In objXMLStamps.attributes
                mobjXMLAppSets.documentElement.setAttribute(objAttr.name, objAttr.value)
            Next
            Exit Sub
        End Try

        ' Success with versions: reattach them, stamp both files with their new times and remember
        ' the path; with no version records, the list is reloaded from UpdateListDestin instead.
        If objXMLAdd.selectSingleNode("/*/versions[version]") Is Nothing = False Then
            mobjXMLAppSets.documentElement.appendChild(objXMLVersions)
            SetRootTimeStamps(strString, UpdateListDestin)
            mstrFolderAndFile = strString
        Else
            'arh kvuli releasu:
            mstrFolderAndFile = strString
            LoadVersionList()
        End If
        ' Cleared only after a successful write; the error branch above leaves Changed as it was.
        Changed = False

    End Sub
    '''<summary>recoverate possible problem of missed update of not actually saved file</summary>
    Public Function FileTimeStampCheck() As Boolean
        ' Returns True when either file's current time differs from the stamp recorded at the last
        ' load or save; returns False when nothing is loaded or both match.
        If Not (mblnLoaded) Then Exit Function
        If rpU.GetAttribute(mobjXMLAppSets.documentElement, "file-time-stamp") <> rpU.GetFileDateTimeStr(rpU.GetAttribute(mobjXMLAppSets.documentElement, "file-destin-tt")) Then
            FileTimeStampCheck = True
        ElseIf rpU.GetAttribute(mobjXMLAppSets.documentElement, "upds-file-time-stamp") <> rpU.GetFileDateTimeStr(rpU.GetAttribute(mobjXMLAppSets.documentElement, "upds-file-destin-tt")) Then
            FileTimeStampCheck = True
        End If
    End Function

    '''<summary>Sets stamps for date checking</summary>
    Private Sub SetRootTimeStamps(Optional ByRef strAppDestin As String = "", Optional ByRef strUpdsDestin As String = "")
        ' An empty path skips that file's stamp pair, so only the given file is restamped.
        If strAppDestin <> "" Then
            mobjXMLAppSets.documentElement.setAttribute("file-time-stamp", rpU.GetFileDateTimeStr(strAppDestin))
            mobjXMLAppSets.documentElement.setAttribute("file-destin-tt", strAppDestin)
        End If
        If strUpdsDestin <> "" Then
            mobjXMLAppSets.documentElement.setAttribute("upds-file-time-stamp", rpU.GetFileDateTimeStr(strUpdsDestin))
            mobjXMLAppSets.documentElement.setAttribute("upds-file-destin-tt", strUpdsDestin)
        End If
    End Sub

    '''<summary>Sets the document type updates list according to changes in configuration</summary>
    Public Function SetUpdatesList() As Boolean
        ' The document types reported as changed by the configuration become the type records of
        ' the newest version.
        Dim strFiles() As String = rpSettings.ConfigVer.ChangedDocTypes

        Dim objXMLNode As MSXML2.IXMLDOMElement

        Dim objXMLList As MSXML2.IXMLDOMNodeList

        Dim i As Long

        SetUpdatesList = False
        If Not Loaded Then Exit Function
        objXMLNode = mobjXMLAppSets.selectSingleNode("/*/versions")
        ' Nothing is done without a versions element; the last child is treated as the newest
        ' version and emptied first, so repeated calls replace its list instead of adding to it.
        If objXMLNode Is Nothing Then Exit Function
        Dim objXMLNewVersion As MSXML2.IXMLDOMElement = objXMLNode.lastChild
        Do Until objXMLNewVersion.firstChild Is Nothing
            objXMLNewVersion.removeChild(objXMLNewVersion.firstChild)
        Loop
        'obsolete records above the 50 most recent versions are omitted in order to reduce data treating
        objXMLList = _
                mobjXMLAppSets.selectNodes("/application_settings/versions/version" _
                & "[position() < " & (objXMLNode.childNodes.length - 50) & "]/type")
        ' Removes matches from the last one back to the first.
        For i = (objXMLList.length - 1) To 0 Step -1
            objXMLList(i).parentNode.removeChild(objXMLList(i))
        Next

        'updating the list of updated document
        For i = 0 To UBound(strFiles)
            rpU.InsertElm(objXMLNewVersion, "type").text = strFiles(i)
        Next
        Changed = True
        SetUpdatesList = True
    End Function

    '''<summary>Returns a list of changes in hierarchical structure to be described/authorized/dismissed - note it has no connection with any particular content of any external dom (appsettings content/instance/doc) related object</summary>
    Public Function GetUpdatesList() As MSXML2.IXMLDOMNodeList
        If Not Loaded Then Exit Function
        ' Selects every version that has type records or follows one that does. Example: v1
        ' without types, v2 with types, v3 without gives v2 and v3.
        GetUpdatesList = mobjXMLAppSets.selectNodes("/application_settings/versions/version[type or preceding-sibling::version[type]]")
    End Function

    '''<summary>Mostly for update and cloning (take a note, it checks 4 folders since the first is more general for the both purposes.. not only for the app folder)</summary>
    Public Function AreReplicFolderswValid() As Boolean
        ' Any error raised while checking jumps to L0, where the function returns its default
        ' False.
        On Error GoTo L0
        AreReplicFolderswValid = False
        If BasicReplicFoldersSystem = "" Then Exit Function
        ' Each of the three folder settings must be non-empty, and an empty result from rpU.MyDir
        ' for the directory counts as a missing folder.
        If rpU.MyDir(BasicReplicFoldersSystem, FileAttribute.Directory) = "" Then Exit Function
        If BasicReplicFoldersAppSyst = "" Then Exit Function
        If rpU.MyDir(BasicReplicFoldersAppSyst, FileAttribute.Directory) = "" Then Exit Function
        If BasicReplicFoldersVersions = "" Then Exit Function
        If rpU.MyDir(BasicReplicFoldersVersions, FileAttribute.Directory) = "" Then Exit Function
        On Error GoTo 0
        AreReplicFolderswValid = True
        Exit Function
L0:

    End Function


    '''<summary>The subfolder and file name, where the settings file is stored</summary>
    Public ReadOnly Property FolderAndFile() As String
        Get
            FolderAndFile = mstrFolderAndFile
        End Get
    End Property

    '''<summary>Loading condition to indicate for the read/write purposes</summary>
    Public Property Loaded() As Boolean
        Get
            Loaded = mblnLoaded
        End Get
        Set(ByVal blnData As Boolean)
            mblnLoaded = blnData
        End Set
    End Property

    '''<summary>The selected company, for what the application is customised</summary>
    Public Property BasicCustomerName() As String
        Get
            ' The name is read with the same helper as the other customer fields, and the setter
            ' writes into the existing name element.
            BasicCustomerName = rpU.GetRootChildNdText(mobjXMLAppSets, "basic/customer/name")
        End Get
        Set(ByVal strData As String)
            mobjXMLAppSets.selectSingleNode("/application_settings/basic/customer/name").text = strData

            'znacka zmeny:
            Changed = True
        End Set
    End Property

    '''<summary>The customer instance sub-type describing the current instance: CODE, TEST, PRE, PROD, DEV - for the chosen customer.. </summary>
    Public Property BasicCustomerInstanceType() As String
        Get
            ' The value read from the DOM is cached in mstrInstanceType; a missing or empty
            ' instance-type reads as DEV.
            If mstrInstanceType = "" Then
                BasicCustomerInstanceType = rpU.GetRootChildNdText(mobjXMLAppSets, "basic/customer/instance-type")
                If BasicCustomerInstanceType = "" Then
                    BasicCustomerInstanceType = "DEV"
                End If
                mstrInstanceType = BasicCustomerInstanceType
            Else
                BasicCustomerInstanceType = mstrInstanceType
            End If
        End Get
        Set(ByVal strData As String)
            Dim strT As String = Trim(UCase(strData))
            Dim strN As String
            ' The test keeps the trimmed upper-case value when it is CODE, TEST, PRE, PROD, SPEC
            ' or OTHER and stores DEV for anything else. Example: " prod " becomes PROD, "qa"
            ' becomes DEV.
            If Not (strT <> "CODE" AndAlso strT <> "TEST" AndAlso strT <> "PRE" AndAlso strT <> "PROD" AndAlso strT <> "SPEC") OrElse strT = "OTHER" Then
                strN = Trim(UCase(strData))
            Else
                strN = "DEV"
            End If
            rpU.SetChildNdText(mobjXMLAppSets.selectSingleNode("/application_settings/basic/customer"), "instance-type", strN)
            ' The cache is refreshed together with the DOM, so the getter does not go back to the
            ' stale value.
            mstrInstanceType = strN

            'znacka zmeny:
            Changed = True
        End Set
    End Property

    Public Function BasicCustomerInstanceOnlyForCondition(Optional ByVal blnAsElement As Boolean = False) As String
        ' Builds an XPath step selecting only-for values that are non-empty and do not name the
        ' current instance type. Example: with PROD and the default flag this gives
        ' @only-for[.!='' and not(contains(., 'PROD'))]; with blnAsElement True the leading @ is
        ' dropped so it matches a child element.
        BasicCustomerInstanceOnlyForCondition = IIf(blnAsElement, "", "@") & "only-for[.!='' and not(contains(., '" & BasicCustomerInstanceType & "'))]"
    End Function

    ''' <summary>
    ''' Returns True when a non-empty only-for list lacks the current instance type; a blank list
    ''' never disables. Example: "TEST,PROD" under PROD is found by InStr, so the result is False.
    ''' </summary>
    Public Function BasicCustomerInstanceOnlyToDisable(ByVal strOnlyForValueToParse As String) As Boolean
        If Trim(strOnlyForValueToParse) = "" Then
            BasicCustomerInstanceOnlyToDisable = False
            Exit Function
        End If
        BasicCustomerInstanceOnlyToDisable = InStr(strOnlyForValueToParse, BasicCustomerInstanceType, CompareMethod.Text) <= 0
    End Function

    '''<summary>The customer instance subtype formated as a number (CODE = 1, TEST = 2, PRE = 3, PROD = 4, OTHER = 6, DEV = 0, SPEC = 5)</summary>
    Public Property BasicCustomerInstanceTypeNo() As Long
        Get
            ' Under Option Compare Text these cases ignore letter case, and any unknown text maps
            ' to DEV.
            Select Case BasicCustomerInstanceType
                Case "CODE" : BasicCustomerInstanceTypeNo = DatCustomerInstanceType.CODE
                Case "TEST" : BasicCustomerInstanceTypeNo = DatCustomerInstanceType.TEST
                Case "PRE" : BasicCustomerInstanceTypeNo = DatCustomerInstanceType.PRE
                Case "PROD" : BasicCustomerInstanceTypeNo = DatCustomerInstanceType.PROD
                Case "SPEC" : BasicCustomerInstanceTypeNo = DatCustomerInstanceType.SPEC
                Case "OTHER" : BasicCustomerInstanceTypeNo = DatCustomerInstanceType.OTHER
                Case Else : BasicCustomerInstanceTypeNo = DatCustomerInstanceType.DEV
            End Select
        End Get
        Set(ByVal lngData As Long)
            ' Numbers not in the list are stored as DEV; each branch goes through the text
            ' property, so it is normalised, cached and marks the settings changed.
            Select Case lngData
                Case DatCustomerInstanceType.CODE : BasicCustomerInstanceType = "CODE"
                Case DatCustomerInstanceType.TEST : BasicCustomerInstanceType = "TEST"
                Case DatCustomerInstanceType.PRE : BasicCustomerInstanceType = "PRE"
                Case DatCustomerInstanceType.PROD : BasicCustomerInstanceType = "PROD"
                Case DatCustomerInstanceType.SPEC : BasicCustomerInstanceType = "SPEC"
                Case DatCustomerInstanceType.OTHER : BasicCustomerInstanceType = "OTHER"
                Case Else : BasicCustomerInstanceType = "DEV"
            End Select

        End Set
    End Property

    Private ReadOnly Property BasicCustomerLangsElm() As MSXML2.IXMLDOMElement
        Get
            ' Creates the langs element under basic/customer on first use, so callers always get
            ' an element.
            BasicCustomerLangsElm = mobjXMLAppSets.selectSingleNode("/*/basic/customer/langs")
            If BasicCustomerLangsElm Is Nothing Then BasicCustomerLangsElm = rpU.InsertElm(mobjXMLAppSets.selectSingleNode("/*/basic/customer"), "langs")
        End Get
    End Property

    '''<summary>The default language for the given customer version </summary>
    Public Property BasicCustomerDefaultLang() As String
        Get
            BasicCustomerDefaultLang = rpU.GetAttribute(BasicCustomerLangsElm, "default")
        End Get
        Set(ByVal strData As String)
            ' The code is trimmed and lower-cased; anything that is not exactly two characters or
            ' not a valid QName is ignored without setting Changed. Example: " EN " is stored as
            ' en.
            strData = Trim(LCase(strData))
            If Len(strData) <> 2 Then Exit Property
            If rpU.IsItValidQName(strData) = False Then Exit Property

            rpU.SetAttribute(BasicCustomerLangsElm, "default", strData)

            'znacka zmeny:
            Changed = True
        End Set
    End Property

    '''<summary>array With the list of internationalisation flags of the given customer UI</summary>
    Public Function BasicCustomerGetAppLangList(Optional ByRef blnIncludeDefault As Boolean = False) As String()
        Dim astrWork() As String = {}
        Dim objNodes As MSXML2.IXMLDOMNodeList
        Dim objNode As MSXML2.IXMLDOMElement
        Dim i As Long

        ' When asked, the default language comes first, followed by each lang element's text in
        ' document order.
        If blnIncludeDefault Then rpU.AddStringToArray(astrWork, BasicCustomerDefaultLang)

        objNodes = mobjXMLAppSets.selectNodes("/*/basic/customer/langs/lang")
        For Each objNode In objNodes
            rpU.AddStringToArray(astrWork, objNode.text, , , False)
        Next
        BasicCustomerGetAppLangList = astrWork
    End Function

    '''<summary>removes a lang code from lang settings of the current customer make, return False if that lang has not been present</summary>
    Public Function BasicCustomerRemoveOtherLang(ByRef strCode As String) As Boolean
        Dim objMember As MSXML2.IXMLDOMElement
        ' Apostrophes are stripped so the code cannot end the XPath string literal; returns False
        ' when no matching lang element exists, and the default attribute is never touched.
        objMember = mobjXMLAppSets.selectSingleNode("/*/basic/customer/langs/lang" _
            & "[.='" & strCode.Replace("'", "") & "']")
        If objMember Is Nothing Then Exit Function
        objMember.parentNode.removeChild(objMember)
        BasicCustomerRemoveOtherLang = True
    End Function

    '''<summary>adds a lang code to langs settings of the current customer make, if not a default lang and if not present yet</summary>
    Public Function BasicCustomerAddOtherLang(ByVal strCode As String) As Boolean
        Dim objLang As MSXML2.IXMLDOMElement
        Dim strDefLang As String

        BasicCustomerAddOtherLang = False

        ' Same two-character QName check as the default language setter.
        strCode = Trim(LCase(strCode))
        If Len(strCode) <> 2 Then Exit Function
        If rpU.IsItValidQName(strCode) = False Then Exit Function

        strDefLang = rpU.GetAttribute(BasicCustomerLangsElm, "default")
        ' With no default yet, the code becomes the default and the function returns False.
        ' Example: adding de sets default de and returns False, adding de again returns False,
        ' adding fr creates a lang element and returns True, and adding fr again returns False.
        If strDefLang = "" Then
            BasicCustomerLangsElm.setAttribute("default", strCode)
            Changed = True
            Exit Function
        ElseIf strDefLang = strCode Then
            Exit Function
        End If

        objLang = BasicCustomerLangsElm.selectSingleNode("lang[.='" & strCode.Replace("'", "") & "']")
        If objLang Is Nothing = False Then Exit Function
        rpU.InsertElm(BasicCustomerLangsElm, "lang").text = strCode

        'znacka zmeny:
        Changed = True
        BasicCustomerAddOtherLang = True
    End Function

    Public Property BasicCustomerWebURI() As String
        Get
            BasicCustomerWebURI = rpU.GetRootChildNdText(mobjXMLAppSets, "basic/customer/web-uri")
        End Get
        Set(ByVal strData As String)
            ' Goes through rpU.SetChildNdText on the customer element, like the instance type,
            ' instead of setting the text of a selected web-uri node.
            rpU.SetChildNdText(mobjXMLAppSets.selectSingleNode("/application_settings/basic/customer"), "web-uri", strData)
            'znacka zmeny:
            Changed = True
        End Set
    End Property

    Public Property BasicCustomerDivision() As String
        Get
            BasicCustomerDivision = rpU.GetRootChildNdText(mobjXMLAppSets, "basic/customer/division")
        End Get
        Set(ByVal strData As String)
            ' Writes into the existing division element; the getter goes through the root-relative
            ' helper.
            mobjXMLAppSets.selectSingleNode("/application_settings/basic/customer/division").text = strData

            'znacka zmeny:
            Changed = True
        End Set
    End Property

    Public Property BasicCustomerAddress() As String
        Get
            BasicCustomerAddress = rpU.GetRootChildNdText(mobjXMLAppSets, "basic/customer/address")
        End Get
        Set(ByVal strData As String)
            ' Writes into the existing address element in the same way as the division.
            mobjXMLAppSets.selectSingleNode("/application_settings/basic/customer/address").text = strData

            'znacka zmeny:
            Changed = True
        End Set
    End Property


    Public Property BasicReplicFoldersSystem() As String
        Get
            BasicReplicFoldersSystem = ""
            ' Reads as empty while nothing is loaded, whatever the DOM holds.
            If Not mblnLoaded Then Exit Property
            BasicReplicFoldersSystem = rpU.GetRootChildNdText(mobjXMLAppSets, "basic/replicator-folders/system")
        End Get
        Set(ByVal strData As String)
            ' Assigning the current value returns early, so Changed is not set for a no-op write.
            If BasicReplicFoldersSystem = strData Then Exit Property
            mobjXMLAppSets.selectSingleNode("/application_settings/basic/replicator-folders/system").text = strData
            'znacka zmeny:
            Changed = True
        End Set
    End Property
End Class
