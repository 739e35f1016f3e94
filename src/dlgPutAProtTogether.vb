' Edits one service protocol XML document held in mobjProtocol. EstablishNewProtocol or
' LoadProtocol fills it and refreshes the controls, handlers write each edit straight into the
' DOM, and SaveProtocol writes it out when closing is confirmed. Methods are pd:request elements
' in pd:requests-group; each has request and response structures whose data node is a pd:void or
' pd:element chosen from combos of 'type:from/nsp:name' strings. mblnDrivs gates all edit
' handlers, so code that refills controls clears and restores it. Option Compare Text makes '='
' and '<>' tests case-insensitive, while XPath lookups stay case-sensitive.
Option Compare Text
Imports MSXML2
Public Class dlgPutAProtTogether

    ''' <summary>
    ''' Cached element whose document holds the application's /protocols/protocol nodes; fetched
    ''' lazily from the application settings and cleared by MarkClosed and by Activated before a
    ''' fresh refresh, so data items are reread per session.
    ''' </summary>
    Private mobjProtDataElm As IXMLDOMElement
    ''' <summary>
    ''' Set by every edit that writes into the DOM and cleared on establish, load and successful
    ''' save; PossibleToClose and OK_Button_Click ask about saving only when it is True.
    ''' </summary>
    Private mblnAnyChange As Boolean = False
    ''' <summary>
    ''' True once RefreshDialogByProtocol ran with blnSetReady; while False, Activated performs that
    ''' first refresh.
    ''' </summary>
    Private mblnOpened As Boolean = False
    ''' <summary>
    ''' Result of the last SaveProtocol call, exposed through ProtSaved; MarkClosed leaves it
    ''' untouched so a caller can read it after the dialog hides.
    ''' </summary>
    Private mblnSaved As Boolean = False
    ''' <summary>
    ''' Gate for the control event handlers: while False they return at once, so filling lists,
    ''' combos or text boxes from code does not write back into the protocol. Routines that change
    ''' controls save the current value, set False and restore it; only
    ''' RefreshDialogByProtocol(True) switches it on.
    ''' </summary>
    Private mblnDrivs As Boolean = False

    ''' <summary>
    ''' The protocol being edited; every pd: XPath query here relies on SetPdSelectionNs having been
    ''' applied to its DOM.
    ''' </summary>
    Private mobjProtocol As New CdatXML
    ''' <summary>
    ''' Application and service names used for the label, for loading referenced protocols and
    ''' settings data, and as a fallback in MakeDataRefByProtocolElement.
    ''' </summary>
    Private mstrAppName As String = ""
    Private mstrWsName As String = ""

    ''' <summary>
    ''' Parsed form of a combo item 'sType:sFrom/sNsp:sName'; GetDataRefSting builds the string and
    ''' ParseDataRefSting splits it. sFrom stays empty for DEF items, so the built-in void item
    ''' reads DEF:/empty:root.
    ''' </summary>
    Private Structure DataRef
        Public sType As String              'DEF | SCH | SVC | ERR
        Public sFrom As String              'Pro elementy by type SCH nebo SVC (sem se uložá nsp, nikoliv location)
        Public sNsp As String               'NS prefix
        Public sName As String              'local name elementu
    End Structure
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'RWS - Protocols - veřejné metody formuláře ---------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'code: 1 *****************************************************************************************************************************
    Public Function EstablishNewProtocol(strAppName As String, strWsName As String) As Boolean
        'Založí nový prázdný protokol v paměti a připraví jej k editaci a uložení pod zadaným jménem aplikace a volané služby.
        'Celý protokol je reprezentován pouze objektem mobjProtocol.
        'Pokud je zadaná aplikace nebo název volané služby neplatný, zobrazí se chyba a nestane se nic.

        Dim strLang As String

        ' Blank or whitespace-only names are rejected before mobjProtocol is touched, so a failed
        ' call leaves any protocol already in the object as it was.
        If Trim(strAppName) = "" Then
            strLang = "dlgPutAProtTogether" : MsgBox(rpLang(strLang, 1, 1), MsgBoxStyle.OkOnly, rpData.Caption)
            Return False
        End If
        If Trim(strWsName) = "" Then
            strLang = "dlgPutAProtTogether" : MsgBox(rpLang(strLang, 1, 2), MsgBoxStyle.OkOnly, rpData.Caption)
            Return False
        End If

        'Musím nastavit nově vytvořený protokol do stavu PROT_LOADED = true, proto nevolám mobjProtocol.CreateNew()
        'ale mobjProtocol.SetAsNew()
        mobjProtocol.SetAsNew("prot-ws-protocol", strAppName, "", 0, strWsName)
        ' The DOM is replaced by a fixed skeleton: one requests-group named 'main', empty
        ' pd:elements and pd:attributes containers, and root service-features with a placeholder
        ' address and binding-style 'none'. The root names are filled in right after from the
        ' arguments.
        mobjProtocol.DOM.loadXML("<?xml version='1.0' encoding='utf-8'?>" &
            "<pd:service-protocol application-name='' service-name='' " &
            "xmlns:pd='http://www.alvaro.com/actions/protocol-description'>" &
            "<pd:requests><pd:requests-group name='main'/></pd:requests>" &
            "<pd:elements/><pd:attributes/>" &
            "<pd:service-features address-location='https://' binding-style='none'/></pd:service-protocol>")
        mobjProtocol.DocumentElement.setAttribute("application-name", strAppName)
        mobjProtocol.DocumentElement.setAttribute("service-name", strWsName)


        ' Must follow loadXML because the selection namespace is a property of the DOM, and must
        ' precede RefreshDialogByProtocol, whose XPath queries use the pd: prefix.
        SetPdSelectionNs()
        ' Stored before the refresh because the label and ReadDataLists read them.
        mstrAppName = strAppName
        mstrWsName = strWsName
        mblnAnyChange = False   'Flag neuloženého rozpracování dokumentu v objektu
        mblnSaved = False

        'Aktualizuj formulář na aktuální data protokolu
        Call RefreshDialogByProtocol(True)

        Return True

    End Function
    'code: 2 *****************************************************************************************************************************
    Public Function LoadProtocol(strAppName As String, strWsName As String) As Boolean
        'Načte obsah daného protokolu do paměti objektu. Názvy aplikace a služby nesmějí být prázdné.
        'Pokud jsou tyto parametry prázdné, program to ohlásí a vrátí False.
        'Pokud daný protokol nelze načíst nebo nemá požadovaný kořenový element, program to ohlásí a vrátí False.
        'Pokud jméno aplikace nebo služby v protokolu nesouhlasí se jmény zadanými pro načtení,
        'pak se po potvrzení uživatelem parametry v kořenovém elementu opraví na zadané hodnoty.

        Dim strLang As String

        ' Every failure path leaves through Exit Function, returning the default False.
        If Trim(strAppName) = "" Then
            strLang = "dlgPutAProtTogether" : MsgBox(rpLang(strLang, 1, 3), MsgBoxStyle.OkOnly, rpData.Caption) : Exit Function
        End If
        If Trim(strWsName) = "" Then
            strLang = "dlgPutAProtTogether" : MsgBox(rpLang(strLang, 1, 4), MsgBoxStyle.OkOnly, rpData.Caption) : Exit Function
        End If

        '-------------------------------------------------------------------------------
        If Not mobjProtocol.Load("prot-ws-protocol", strAppName, "", 0, strWsName) Then
            strLang = "dlgPutAProtTogether" : MsgBox(rpLang(strLang, 1, 5) & mobjProtocol.RpError.Description) : Exit Function
        End If
        ' baseName ignores the prefix, so any root whose local name is service-protocol passes
        ' this check.
        If mobjProtocol.DocumentElement.baseName <> "service-protocol" Then
            strLang = "dlgPutAProtTogether" : MsgBox(rpLang(strLang, 1, 6) & mobjProtocol.DocumentElement.baseName & rpLang(strLang, 1, 6, 2)) : Exit Function
        End If
        ' When the stored application name differs (other than in letter case, under Option
        ' Compare Text), Yes rewrites it and No aborts with False before the form is refreshed;
        ' service-name below works the same way. The rewrite does not count as a change, since
        ' mblnAnyChange is cleared afterwards.
        If rpU.GetAttribute(mobjProtocol.DocumentElement, "application-name") <> strAppName Then
            If MsgBox(rpLang("dlgPutAProtTogether", 1, 7, 1) & rpU.GetAttribute(mobjProtocol.DocumentElement, "application-name") &
                      rpLang("dlgPutAProtTogether", 1, 7, 2) & strAppName & rpLang("dlgPutAProtTogether", 1, 7, 3), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then
                mobjProtocol.DocumentElement.setAttribute("application-name", strAppName)
            Else : Exit Function
            End If
        End If
        If rpU.GetAttribute(mobjProtocol.DocumentElement, "service-name") <> strWsName Then
            If MsgBox(rpLang("dlgPutAProtTogether", 1, 8, 1) & rpU.GetAttribute(mobjProtocol.DocumentElement, "service-name") &
                      rpLang("dlgPutAProtTogether", 1, 8, 2) & strWsName & rpLang("dlgPutAProtTogether", 1, 8, 3), MsgBoxStyle.YesNo, rpData.Caption) = MsgBoxResult.Yes Then
                mobjProtocol.DocumentElement.setAttribute("service-name", strWsName)
            Else : Exit Function
            End If
        End If

        ' Applied before the refresh so the pd: XPath queries on the loaded document resolve.
        SetPdSelectionNs()
        mstrAppName = strAppName
        mstrWsName = strWsName

        mblnAnyChange = False   'Flag neuloženého rozpracování dokumentu v objektu
        mblnSaved = False    'Ještě nedošlo k úspěšnému uložení dat ze správy objektu protokolu do souboru

        'Aktualizuj formulář na aktuální data protokolu
        Call RefreshDialogByProtocol(True)
        Return True

    End Function
    'code: 3 ****************************************************************************************************************************
    Private Function SaveProtocol() As Boolean
        'Uloží editovaný protokol zpět do souboru pod stejným názvem který má nebo byl uveden při EstablishNewProtocol().

        Dim strLang As String

        ' Without a loaded protocol nothing is written and the function returns False.
        If Not mobjProtocol.Loaded Then
            strLang = "dlgPutAProtTogether" : MsgBox(rpLang(strLang, 1, 9), MsgBoxStyle.OkOnly, rpData.Caption) : Exit Function
        End If

        ' The function's return variable doubles as the save result: mblnSaved mirrors it, and
        ' only a successful save clears mblnAnyChange.
        SaveProtocol = mobjProtocol.Save()
        mblnSaved = SaveProtocol
        If Not SaveProtocol Then
            strLang = "dlgPutAProtTogether" : MsgBox(rpLang(strLang, 1, 10) & mobjProtocol.RpError.Description) : Exit Function
        Else
            mblnAnyChange = False
        End If

    End Function
    'code: 4 ****************************************************************************************************************************
    Private Sub AddMethod(Optional strInit As String = "")
        'Ptá se uživatele na název nové metody. pak požadovanou metodu přidá do protokolu jako elemnet <pd:request>.
        'pokud daná metoda existuje, ohlásí to a ptá se znovu

        Dim strName As String = ""
        Dim objReq As IXMLDOMElement
        Dim strTitle As String = ""

        ' An empty answer, from cancelling or from AskForName rejecting the input, aborts. The
        ' second prompt asks for the group with the same initial text; an empty group answer later
        ' picks the first existing group.
        strName = AskForName(strInit)
        If strName = "" Then Exit Sub
        strTitle = AskForName(strInit, rpLang("dlgPutAProtTogether", 1, 11))

        ' A duplicate name shows a message and restarts with that name as initial text, so both
        ' the name and the group are asked again.
        If GetMethodNode(strName) IsNot Nothing Then
            MsgBox(rpLang("dlgPutAProtTogether", 1, 12) & strName & rpLang("dlgPutAProtTogether", 1, 12, 2), MsgBoxStyle.OkOnly, rpData.Caption)
            AddMethod(strName)
            Exit Sub
        End If

        ' GetProtRequestsGroupElement finds the named group or creates it, so typing a new group
        ' name adds a new pd:requests-group.
        objReq = rpU.InsertElm(GetProtRequestsGroupElement(strTitle), "pd:request", , , rpData.NsActProtD)
        If objReq Is Nothing Then Exit Sub

        objReq.setAttribute("name", strName)

        ' Each new request gets both structures, each holding a pd:void data node, so the combo
        ' and parameter code can always find them. The request is passed explicitly because it is
        ' not yet selected.
        EnsureStructureNode("request-structure", objReq)
        EnsureStructureNode("response-structure", objReq)

        ' The list is rebuilt from the DOM, so the new item shows in document order, grouped by
        ' requests-group, not necessarily last.
        ReadMethodList()
        mblnAnyChange = True

        ' Setting the selection raises lstMethods.SelectedIndexChanged, which refreshes the method
        ' fields when mblnDrivs is True.
        SelectMethodItemByName(strName)
    End Sub
    'code: 5 ****************************************************************************************************************************
    Private Sub EditMethodName(Optional strInit As String = "")
        'Ptá se uživatele na přejmenování vybrané metody

        Dim strMethod As String, strNewTitle As String

        ' Only the selected method can be renamed; with nothing selected SelectedMethodName is
        ' empty and nothing happens.
        strMethod = SelectedMethodName
        If strMethod = "" Then Exit Sub

        ' After a name conflict the rejected name comes back as strInit, so the prompt offers it
        ' for correction instead of the current name.
        strNewTitle = Me.AskForName(CStr(IIf(strInit = "", strMethod, strInit)))
        If strNewTitle = "" Then Exit Sub
        ' Under Option Compare Text this also ignores a change only in letter case, e.g. 'getitem'
        ' to 'GetItem'.
        If strNewTitle = strMethod Then Exit Sub

        If GetMethodNode(strNewTitle) IsNot Nothing Then
            MsgBox(rpLang("dlgPutAProtTogether", 1, 12) & strNewTitle & rpLang("dlgPutAProtTogether", 1, 12, 2), MsgBoxStyle.OkOnly, rpData.Caption)
            Call EditMethodName(strNewTitle) : Exit Sub
        End If

        ' Only the name attribute changes; structures and parameters stay on the element.
        ' mblnAnyChange is set afterwards by cmdEdit_Click.
        rpU.SetAttribute(SelectedMethodNode, "name", strNewTitle)

        Call ReadMethodList()
        Call SelectMethodItemByName(strNewTitle)

    End Sub
    'code: 6 ****************************************************************************************************************************
    Private Sub RemoveMethod()
        'Na vyžádání zkusí vybranou metodu odebrat z protokolu.

        Dim strByName As String
        Dim elmRequest As IXMLDOMElement
        ' The neighbour is read before deletion so selection moves to the next item, or to the
        ' previous one when the last is removed; e.g. with A, B, C and C selected it returns B.
        strByName = SelectedMethodButOneName

        elmRequest = SelectedMethodNode
        If elmRequest Is Nothing Then MsgBox(rpLang("dlgPutAProtTogether", 1, 13), MsgBoxStyle.OkOnly, rpData.Caption) : Exit Sub
        If MsgBox(rpLang("dlgPutAProtTogether", 2, 1) & SelectedMethodName & "?", MsgBoxStyle.OkCancel, rpData.Caption) <> MsgBoxResult.Ok Then Exit Sub

        ' Removes the request with all its structures and parameters; its requests-group element
        ' stays, even if now empty.
        elmRequest.parentNode.removeChild(elmRequest)

        Call ReadMethodList()
        mblnAnyChange = True
        Call SelectMethodItemByName(strByName)
    End Sub
    'code: 7 ****************************************************************************************************************************
    Private Sub AddParameter(Optional strInit As String = "")
        'Přidá parametr na konec kolekce parametrů.

        Dim strName As String
        Dim objParam As IXMLDOMElement

        ' A duplicate name within the selected method is reported and the prompt reopens with the
        ' rejected name.
        strName = AskForName(strInit)
        If strName = "" Then Exit Sub
        If GetParamNode(strName) IsNot Nothing Then
            MsgBox(rpLang("dlgPutAProtTogether", 2, 2, 1) & strName & rpLang("dlgPutAProtTogether", 2, 2, 2), MsgBoxStyle.OkOnly, rpData.Caption)
            Call AddParameter(strName) : Exit Sub
        End If

        'Přidají se parametry GET požadavku do <pd:request-structure> podřízené elementy <pd:param>
        objParam = EnsureStructureNode("request-structure")
        ' EnsureStructureNode creates pd:request-structure and its data node when missing; Nothing
        ' here means no method is selected.
        If objParam Is Nothing Then Exit Sub
        objParam = rpU.InsertElm(objParam, "pd:param", , GetStructureContNode("request-structure"), rpData.NsActProtD)
        If objParam Is Nothing Then Exit Sub

        ' New parameters default to content-value 'string'; cmdAddParam_Click then opens
        ' EditParameterProps for the selected new item.
        objParam.setAttribute("name", strName)
        objParam.setAttribute("content-value", "string")
        ' Reloading and selecting by name is what lets the following EditParameterProps find the
        ' new parameter through the list selection.
        Call ReadParamList()
        Call SelectParamItemByName(strName)
        mblnAnyChange = True
    End Sub
    'code: 8 ****************************************************************************************************************************
    Private Sub EditParameterProps(Optional strInit As String = "")
        'Zobrazí dialog vlastností vybraného parametru a změny uloží do jeho elementu <pd:param>

        Dim strParamName As String

        ' Works only on the selected parameter, which SelectedParamNode looks up again on every
        ' access.
        strParamName = SelectedParamName
        If strParamName = "" Then Exit Sub

        ' strInit is non-empty only when re-entered after a name conflict, so the dialog then
        ' shows the rejected name instead of the stored one.
        If strInit = "" Then strInit = rpU.GetAttribute(SelectedParamNode, "name")

        With dlgProtParamProps
            .ParamName = strInit
            .ParamDescr = rpU.GetAttribute(SelectedParamNode, "descr")
            .ParamDataType = rpU.GetAttribute(SelectedParamNode, "content-value")
            ' required is stored as the text 'true' or 'false'; any other stored value reads as
            ' not required.
            .ParamRequired = (rpU.GetAttribute(SelectedParamNode, "required") = "true")
            .ParamInit = rpU.GetAttribute(SelectedParamNode, "initial")
        End With

        dlgProtParamProps.ShowDialog()
        ' Any result other than OK leaves the element unchanged.
        If dlgProtParamProps.DialogResult <> DialogResult.OK Then Exit Sub

        ' The conflict check runs only for a real rename; under Option Compare Text a case-only
        ' rename counts as the same name. Both operands of And are evaluated, so GetParamNode runs
        ' either way.
        If strParamName <> dlgProtParamProps.ParamName And GetParamNode(dlgProtParamProps.ParamName) IsNot Nothing Then
            MsgBox(rpLang("dlgPutAProtTogether", 2, 2, 1) & dlgProtParamProps.ParamName & rpLang("dlgPutAProtTogether", 2, 2, 2), MsgBoxStyle.OkOnly, rpData.Caption)
            Call EditParameterProps(dlgProtParamProps.ParamName) : Exit Sub
        End If

        rpU.SetAttribute(SelectedParamNode, "name", dlgProtParamProps.ParamName)
        rpU.SetAttribute(SelectedParamNode, "descr", dlgProtParamProps.ParamDescr)
        rpU.SetAttribute(SelectedParamNode, "content-value", dlgProtParamProps.ParamDataType)
        rpU.SetAttribute(SelectedParamNode, "required", CStr(IIf(dlgProtParamProps.ParamRequired, "true", "false")))
        rpU.SetAttribute(SelectedParamNode, "initial", dlgProtParamProps.ParamInit)

        ' Rebuilt from the DOM and reselected by the new name so the list shows the rename.
        Call ReadParamList()
        Call SelectParamItemByName(dlgProtParamProps.ParamName)
    End Sub
    'code: 9 ****************************************************************************************************************************
    Private Sub RemoveParam()
        'Odebere vybraný parametr příslušného elementu

        Dim strByName As String, elmParam As IXMLDOMElement
        ' Neighbour name read before deletion, as in RemoveMethod; unlike methods, parameters go
        ' without a confirmation prompt.
        strByName = SelectedParamButOneName

        elmParam = SelectedParamNode
        If elmParam Is Nothing Then MsgBox(rpLang("dlgPutAProtTogether", 2, 3), MsgBoxStyle.OkOnly, rpData.Caption) : Exit Sub

        elmParam.parentNode.removeChild(elmParam)

        Call ReadParamList()
        Call SelectParamItemByName(strByName)
        mblnAnyChange = True

    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'RWS - Protocols - privátní metody formuláře ----------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'code: 20 ***************************************************************************************************************************
    Private Sub RefreshDialogByProtocol(Optional blnSetReady As Boolean = False)
        'Obsah objektu mobjProtocol se promítne do prvků dialogu.

        Dim blnDrivs As Boolean = mblnDrivs

        ' Nothing is shown until a protocol is loaded; Activated may call this before
        ' EstablishNewProtocol or LoadProtocol.
        If Not mobjProtocol.Loaded Then Exit Sub
        ' Events are muted while controls are filled, so setting txtServiceUrl.Text and list
        ' selections neither writes back nor sets mblnAnyChange.
        mblnDrivs = False

        lblServiceName.Text = mstrAppName & " / " & mstrWsName
        txtServiceUrl.Text = GetServiceFeature(mobjProtocol.DocumentElement, "address-location")

        ' Combos are filled before the method list; RefreshMethodFieds then matches combo items to
        ' whichever method ends up selected.
        ReadDataLists()     'Nahraj nabídky do comboboxů
        Call ReadMethodList()
        Call RefreshMethodFieds()   'Zobrazí se stav na vybranou metodu

        mblnDrivs = blnDrivs
        ' Only this path leaves events enabled and marks the dialog opened, after which Activated
        ' stops refreshing.
        If blnSetReady Then
            mblnOpened = True
            mblnDrivs = True
        End If

    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------------
    ' Práce s listboxem metod a parametrů ---------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'code: 21 ***************************************************************************************************************************
    Private Sub ReadMethodList(Optional blnRemeberSelection As Boolean = False)
        'Načte do seznamu listboxu seznam metod podle obsahu mobjProtocol

        Dim objReq As IXMLDOMElement
        ' The current name is captured before Clear drops the selection, so blnRemeberSelection
        ' can restore it.
        Dim strSelectedMethod As String = SelectedMethodName
        Dim blnDrivs As Boolean = mblnDrivs
        mblnDrivs = False

        lstMethods.Items.Clear()
        ' Requests from all groups are listed in document order; those with missing or empty names
        ' are excluded by the MethodNodeList predicate.
        If MethodNodeList IsNot Nothing Then
            For Each objReq In MethodNodeList
                lstMethods.Items.Add(rpU.GetAttribute(objReq, "name"))
            Next
        End If

        mblnDrivs = blnDrivs
        If blnRemeberSelection Then Call SelectMethodItemByName(strSelectedMethod)
    End Sub
    'code: 21.1 *************************************************************************************************************************
    Private Sub ReadDataLists()
        'Načte datové elementy do comboboxů (vstupní a výstupní). Protokoly s elementy jsou uloženy
        'v podřízených uzlech <protocol> uzlu <protocols>, který se načítá z nastavení aplikace.

        Dim strsType() As String = {"empty", "text", "base64", "hex"}
        ' Four built-in DEF items come first in this order, each formatted 'DEF:/<kind>:root',
        ' e.g. DEF:/text:root.
        Dim lngPrefixes As Long

        Dim objProtList As IXMLDOMNodeList
        Dim objProtElm As IXMLDOMElement
        Dim objDataNodeList As IXMLDOMNodeList
        Dim objDataElm As IXMLDOMElement
        Dim blnDrivs As Boolean = mblnDrivs
        Dim objDataRef As DataRef

        If Not mobjProtocol.Loaded Then Exit Sub
        mblnDrivs = False

        cmbInputData.Items.Clear()
        cmbOutputData.Items.Clear()
        ' One DataRef is reused: for the built-ins sName stays 'root' and sFrom empty, while the
        ' loop below overwrites all four fields per element.
        objDataRef = GetInitDataRef()
        objDataRef.sType = "DEF"
        objDataRef.sNsp = "empty"
        objDataRef.sName = "root"

        '!Nejprve vyplň neelement nebo void datové bloky v rozsahu definovaném polem strsType:
        For lngPrefixes = 0 To UBound(strsType)
            objDataRef.sNsp = strsType(lngPrefixes)
            cmbInputData.Items.Add(GetDataRefSting(objDataRef))
            cmbOutputData.Items.Add(GetDataRefSting(objDataRef))
        Next

        '!Nyní načti elementy ze všech protokolů aplikace (uzly /protocols/protocol/element)

        If mobjProtDataElm Is Nothing Then
            ' Fetched once and cached; without settings data only the four built-in items are
            ' offered.
            mobjProtDataElm = rpSettings.AppSettings.GetAppProtDataNodesElm(mstrAppName)
            If mobjProtDataElm Is Nothing Then Exit Sub
            If mobjProtDataElm.ownerDocument Is Nothing Then Exit Sub
        End If

        ' The absolute path searches the whole document owning the cached element; only protocols
        ' with @type, @name and at least one element child contribute.
        objProtList = mobjProtDataElm.selectNodes("/protocols/protocol[element and @type and @name]")
        For Each objProtElm In objProtList
            ' type 'service' maps to SVC and any other type to SCH; e.g. a protocol type='schema'
            ' name='inv' with element name='Item' ns-prefix='inv' adds 'SCH:inv/inv:Item' to both
            ' combos.
            objDataRef.sType = CStr(IIf(objProtElm.getAttribute("type") = "service", "SVC", "SCH"))
            objDataRef.sFrom = CStr(objProtElm.getAttribute("name"))
            objDataNodeList = objProtElm.selectNodes("element")
            For Each objDataElm In objDataNodeList
                objDataRef.sName = rpU.GetAttribute(objDataElm, "name")
                objDataRef.sNsp = rpU.GetAttribute(objDataElm, "ns-prefix")
                cmbInputData.Items.Add(GetDataRefSting(objDataRef))
                cmbOutputData.Items.Add(GetDataRefSting(objDataRef))
            Next
        Next

        ' Selection is applied while events are still muted, so matching items does not trigger
        ' SetSelectedDataNode.
        Call SelectInAndOutPutItemsByProtocol()
        mblnDrivs = blnDrivs

    End Sub
    'code: 21.2 *************************************************************************************************************************
    Private Sub SelectInAndOutPutItemsByProtocol()
        'Nastaví objekty cmbInputData a cmbOutputData do stavu dle atributů elementů <pd:request-structure>, <pd:response-structure>

        Dim lngItem As Long
        Dim strDataString As String
        Dim blnDrivs As Boolean = mblnDrivs

        ' Both combos are cleared first, so with no selected method nothing shows as selected.
        mblnDrivs = False
        cmbInputData.SelectedIndex = -1
        cmbInputData.Text = ""
        cmbOutputData.SelectedIndex = -1
        cmbOutputData.Text = ""

        If SelectedMethodNode Is Nothing Then mblnDrivs = blnDrivs : Exit Sub

        ' The first pd:element or pd:void under the structure becomes a reference string matched
        ' against the items; the match is case-insensitive under Option Compare Text.
        strDataString = MakeDataItemStringByProtocolElement(SelectedMethodNode.selectSingleNode("pd:request-structure/*[local-name()='element' or local-name()='void']"))
        If strDataString <> "" Then     'Nastav cmbInputData
            For lngItem = 0 To cmbInputData.Items.Count - 1
                If cmbInputData.Items(lngItem) = strDataString Then cmbInputData.SelectedIndex = lngItem : Exit For
            Next
            ' A node whose string matches no item, e.g. an element whose ns-prefix differs from
            ' the built-in kind names, is appended as a new item so the combo still shows it.
            If cmbInputData.SelectedIndex < 0 Then  'Není obsažen v seznamu odpovídající odkaz na vstupní data
                cmbInputData.Items.Add(strDataString)
                cmbInputData.SelectedIndex = cmbInputData.Items.Count - 1
            End If
        End If

        strDataString = MakeDataItemStringByProtocolElement(SelectedMethodNode.selectSingleNode("pd:response-structure/*[local-name()='element' or local-name()='void']"))
        If strDataString <> "" Then     'Nastav cmbOutputData
            For lngItem = 0 To cmbOutputData.Items.Count - 1
                If cmbOutputData.Items(lngItem) = strDataString Then cmbOutputData.SelectedIndex = lngItem : Exit For
            Next
            If cmbOutputData.SelectedIndex < 0 Then     'Není obsažen v seznamu odpovídající odkaz na výstupní data
                cmbOutputData.Items.Add(strDataString)
                cmbOutputData.SelectedIndex = cmbOutputData.Items.Count - 1
            End If
        End If

        mblnDrivs = blnDrivs

    End Sub
    'code: 22 ***************************************************************************************************************************
    Private Sub RefreshMethodFieds()
        'Zobrazí obsah vybrané metody v polích dialogu pod seznamem metod. pokud není vybrána žádná metoda jsou pole vyprázdněna.

        Dim elmMethod As IXMLDOMElement : elmMethod = SelectedMethodNode
        ' All field and parameter controls are enabled only when a method node is found.
        Dim blnEnabled As Boolean = (elmMethod IsNot Nothing)
        Dim blnDrivs As Boolean = mblnDrivs
        mblnDrivs = False

        If Not blnEnabled Then    'Nepovedlo se vybrat metodu odpovídající poli - vyprázdni jej
            lstParemeters.Items.Clear()
            txtErrLocn.Text = ""
            txtErrDetl.Text = ""
            txtRelUrl.Text = ""
            txtGroup.Text = ""

        Else    'Vyberanou metodu se podařilo vyhledat a vybrat - naplň pole obsahem odpovídajícího atributu
            ' The method's relative URL sits in its own pd:service-features, separate from the
            ' root one shown in txtServiceUrl.
            txtRelUrl.Text = GetServiceFeature(elmMethod, "address-location")     'Relativní URL požadavku
            ' The group shown is the name of the enclosing pd:requests-group.
            txtGroup.Text = rpU.GetChildNdAttr(elmMethod, "ancestor::pd:requests-group", "name")
            txtErrLocn.Text = rpU.GetChildNdAttr(elmMethod, "pd:response-structure", "error-location")
            txtErrDetl.Text = rpU.GetChildNdAttr(elmMethod, "pd:response-structure", "error-detail")

            Call ReadParamList()
        End If

        ' Called in both branches, so the combos are cleared when no method is selected.
        Call SelectInAndOutPutItemsByProtocol()

        cmdAddParam.Enabled = blnEnabled
        cmdEditParam.Enabled = blnEnabled
        cmdRemoveParam.Enabled = blnEnabled
        lstParemeters.Enabled = blnEnabled

        cmbOutputData.Enabled = blnEnabled
        cmbInputData.Enabled = blnEnabled

        txtErrLocn.Enabled = blnEnabled
        txtErrDetl.Enabled = blnEnabled
        txtRelUrl.Enabled = blnEnabled
        txtGroup.Enabled = blnEnabled

        mblnDrivs = blnDrivs
    End Sub
    'code: 23 ***************************************************************************************************************************
    Private Sub ReadParamList(Optional blnRemeberSelection As Boolean = False)
        'Načte do seznamu listboxu seznam parametrů vybrané metody podle obsahu mobjProtocol

        Dim objParam As IXMLDOMElement
        ' Current selection saved before Clear, as in ReadMethodList.
        Dim strSelectedParam As String = SelectedParamName
        Dim blnDrivs As Boolean = mblnDrivs
        mblnDrivs = False

        lstParemeters.Items.Clear()
        ' ParamNodeList yields Nothing when no method is selected, leaving the list empty.
        If ParamNodeList IsNot Nothing Then
            For Each objParam In ParamNodeList
                lstParemeters.Items.Add(rpU.GetAttribute(objParam, "name"))
            Next
        End If

        mblnDrivs = blnDrivs
        If blnRemeberSelection Then Call SelectParamItemByName(strSelectedParam)
    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------------
    ' Metody pro práci s <pd:service-feature> ------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'code: 10 ***************************************************************************************************************************
    Private Sub SetServiceFeature(ByRef objOwnerElem As IXMLDOMElement, strName As String, strValue As String)
        'Vlastnosti služby (např. address-location) se ukládají jako atributy elementu <pd:service-features>.
        'Pokud není zadán vlastník, nestane se nic.
        'Pokud <pd:service-features> ještě neexistuje, vloží se.
        'Pokud daný atribut existuje, tento se přepíše novou hodnotou (i prázdnou)

        Dim elmFeatures As IXMLDOMElement

        ' A Nothing owner, e.g. from no selected method, is ignored.
        If objOwnerElem Is Nothing Then Exit Sub
        elmFeatures = objOwnerElem.selectSingleNode("pd:service-features")

        ' A newly created features element gets binding-style 'none' before the requested
        ' attribute, so it is never written without it.
        If elmFeatures Is Nothing Then
            elmFeatures = rpU.InsertElm(objOwnerElem, "pd:service-features", True, , rpData.NsActProtD)
            rpU.SetAttribute(elmFeatures, "binding-style", "none")  'Atribut pro předejití invalidity schema
        End If
        ' An existing value is overwritten, including with an empty string.
        rpU.SetAttribute(elmFeatures, strName, strValue)

    End Sub
    'code: 24 ***************************************************************************************************************************
    Private Function GetServiceFeature(ByRef objOwnerElem As IXMLDOMElement, strName As String) As String
        'Viz SetServiceFeature. 

        Return rpU.GetChildNdAttr(objOwnerElem, "pd:service-features", strName)
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'Vyhledávání uzlů protokolu --------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'code: 30 ***************************************************************************************************************************
    Private Function GetMethodNode(strByName As String) As IXMLDOMElement
        'Vrací nalezený elemnet <pd:request> s daným jménem nebo nothing pokud takový element neexistuje. nevyhodnocuje skupiny.
        '<pd:requests-group>.
        Try
            ' Searches every group, so names must be unique across the whole protocol, and returns
            ' the first match. The XPath comparison is case-sensitive, unlike the Option Compare
            ' Text checks elsewhere. Any exception yields Nothing.
            GetMethodNode = mobjProtocol.SelectSingleNode("/pd:service-protocol/pd:requests/pd:requests-group/pd:request[@name='" & strByName & "'][1]")
        Catch ex As Exception : GetMethodNode = Nothing
        End Try
    End Function
    'code: 31 ***************************************************************************************************************************
    Private Function GetParamNode(strByName As String, Optional strInMethodName As String = "") As IXMLDOMElement
        'Vrací nalezený elemnet <pd:param> s daným jménem nebo nothing pokud takový element neexistuje v dané metodě.
        Dim objMethod As IXMLDOMElement
        Try
            ' An empty method name means the selected method; with none selected the call on
            ' Nothing throws and the Catch turns that into a Nothing result.
            If strInMethodName = "" Then objMethod = SelectedMethodNode Else objMethod = GetMethodNode(strInMethodName)
            GetParamNode = objMethod.selectSingleNode("pd:request-structure/pd:param[@name='" & strByName & "'][1]")
        Catch ex As Exception : GetParamNode = Nothing
        End Try
    End Function
    'code: 34 ***************************************************************************************************************************
    Private Function AskForName(Optional strInit As String = "", Optional strCustomMessage As String = "") As String
        'Ptá se na název metody nebo parametru.

        If strCustomMessage = "" Then
            ' Default prompt for method and parameter names; AddMethod passes its own text for the
            ' group prompt.
            strCustomMessage = "Zvolte platný název ze znaků anglické abecedy, čísel (nikoli na začátku), pomlček a podtržítek:"
        End If
        ' InputBox returns an empty string when cancelled; the answer is passed through
        ' rpU.ConvertToQName, and callers treat an empty result as cancel.
        AskForName = rpU.ConvertToQName(InputBox(strCustomMessage, rpData.Caption, strInit), True, True, True, True, 3, True)
    End Function
    'code: 32 ***************************************************************************************************************************
    Private Sub SetSelectedDataNode(Optional strTo As String = "input")
        'Podle vybrané položky comba nastaví datový uzel <pd:request-structure> | <pd:response-structure> vybrané metody.
        'strTo == 'input' | 'output'
        'Položka DEF:/empty:root nastaví prázdný uzel <pd:void>, ostatní položky DEF vloží <pd:element> daného typu,
        'položky SCH a SVC vloží element převzatý z odkazovaného protokolu.

        Dim objComboBox As ComboBox         'Combo se vstupními a výstupními daty protokolu
        ' objDataNode is the structure's current data node and objParent its pd:request-structure
        ' or pd:response-structure, where the replacement is added before the old node is removed.
        Dim objDataNode As IXMLDOMElement   'Nalezený element <void> nebo <element> v <pd:...-structure> protokolu 
        Dim objParent As IXMLDOMElement     'Rodič objDataNode
        Dim objNewData As IXMLDOMElement    'Void nebo element který je vkládán do rodiče
        Dim strNewType As String = ""
        Dim blnDrivs As Boolean = mblnDrivs
        Dim blnSetToVoid As Boolean = False
        Dim strSelected As String = ""

        mblnDrivs = False

        If mobjProtDataElm Is Nothing Then
            mobjProtDataElm = rpSettings.AppSettings.GetAppProtDataNodesElm(mstrAppName)
        End If

        Select Case strTo
            Case "input" : objComboBox = cmbInputData
            Case "output" : objComboBox = cmbOutputData
            Case Else : mblnDrivs = blnDrivs : Exit Sub
        End Select

        ' No selection means nothing to apply.
        If objComboBox.SelectedIndex < 0 Then Exit Sub

        ' The chosen item string is parsed; an empty or ERR result leaves the protocol unchanged.
        With ParseDataRefSting(objComboBox.Items(objComboBox.SelectedIndex))
            If .sType = "" Or .sType = "ERR" Then mblnDrivs = blnDrivs : Exit Sub

            ' EnsureStructureNode guarantees the structure and a data node exist, creating a
            ' pd:void when needed, so there is always a node to replace.
            objDataNode = EnsureStructureNode(CStr(IIf(strTo = "input", "request-structure", "response-structure")))
            If objDataNode Is Nothing Then Exit Sub

            objParent = objDataNode.parentNode
            strSelected = objComboBox.Items(objComboBox.SelectedIndex)

            ' DEF:/empty:root is the void item; every other DEF kind becomes a pd:element.
            If (.sType = "DEF" And .sNsp = "empty") Then blnSetToVoid = True

            ' Choosing the item that already describes the current node, or void when the node is
            ' already void, changes nothing.
            If MakeDataItemStringByProtocolElement(objDataNode) = strSelected Then Return   'Beze změny: typ, name i NS mají stejnou hodnotu
            If blnSetToVoid And objDataNode.baseName = "void" Then Return   'Beze změny: prázdná struktura zůstává prázdná

            mblnDrivs = blnDrivs

            ' Only a hand-built element (not void, with child elements and no @from) asks for
            ' confirmation, since replacing it discards that content; No restores the combos from
            ' the protocol.
            If objDataNode.baseName <> "void" And objDataNode.selectSingleNode("*") IsNot Nothing _
                And objDataNode.getAttributeNode("from") Is Nothing Then
                If MsgBox(rpLang("dlgPutAProtTogether", 2, 4), MsgBoxStyle.YesNo, rpData.Caption) <> MsgBoxResult.Yes Then
                    Call SelectInAndOutPutItemsByProtocol()
                    mblnDrivs = blnDrivs
                    Exit Sub
                End If
            End If

            '-----------------------------------------------------------------------------------------------------------------------------
            'Výchozí datové typy (DEF):
            '-----------------------------------------------------------------------------------------------------------------------------
            If .sType = "DEF" Then
                ' For DEF kinds a new pd:void or pd:element is inserted into the structure. An
                ' element gets its ns from the rpData constant for its kind, and text, base64 and
                ' hex also get content-value 'string'; an unknown kind leaves ns empty.
                objNewData = rpU.InsertElm(objParent, CStr(IIf(blnSetToVoid, "pd:void", "pd:element")), , , rpData.NsActProtD)
                If objNewData IsNot Nothing And Not blnSetToVoid Then
                    Select Case .sNsp
                        Case "empty" : strNewType = rpData.NsActEmpty
                        Case "base64" : strNewType = rpData.NsActBase64
                            objNewData.setAttribute("content-value", "string")
                        Case "json" : strNewType = rpData.NsActJson
                        Case "text" : strNewType = rpData.NsActText
                            objNewData.setAttribute("content-value", "string")
                        Case "hex" : strNewType = rpData.NsActHex
                            objNewData.setAttribute("content-value", "string")
                        Case "csv" : strNewType = rpData.NsActCsv
                        Case Else : strNewType = ""
                    End Select
                    ' ns-prefix is taken from the application settings for that namespace, with
                    ' the kind name as second argument; the element is named after sName, which is
                    ' 'root' for the built-ins.
                    objNewData.setAttribute("ns-prefix", rpSettings.AppSettings.GetNsPrefix(strNewType, .sNsp))
                    objNewData.setAttribute("name", .sName)
                    objNewData.setAttribute("ns", strNewType)
                End If
            Else
            '-----------------------------------------------------------------------------------------------------------------------------
            ' Element z protokolu služby nebo ze schematu:
            '-----------------------------------------------------------------------------------------------------------------------------
                objNewData = InsertDataElement(objParent, .sNsp, .sName, IIf(.sType = "SVC", "service", "schema") & ":" & .sFrom)
            End If
            ' The old node is removed only after the new one is added to the same parent. SCH and
            ' SVC items were added by InsertDataElement as a copy from the referenced protocol
            ' carrying @from 'service:<name>' or 'schema:<name>'.
            objParent.removeChild(objDataNode)
            mblnAnyChange = True
            mblnDrivs = blnDrivs
        End With

    End Sub

    'code: 28 *************************************************************************************************************************
    Private Function EnsureStructureNode(strStructureType As String, Optional ByRef objReqElem As IXMLDOMElement = Nothing) As IXMLDOMElement
        'Zajistí, aby v požadavku existoval potřebný node typu 'request-structure | response-structure'. Pokud daný elemet není v požadavku
        'definován, pak jej vytvoří. Vrací datový uzel struktury (<pd:element> nebo <pd:void>); pokud žádný není, vloží prázdný <pd:void>.
        'Pokud není předán požadavek, použije se vybraná metoda.

        Dim objStructure As IXMLDOMElement = Nothing
        Dim objStructElem As IXMLDOMElement

        ' An empty structure type falls through and returns Nothing.
        If strStructureType = "" Then
            ' This case cannot happen because EnsureStructureNode() funtion is supposed to call only internally by the class' functions.
        Else
            ' objReqElem is ByRef, so when omitted it is filled with the selected method;
            ' AddMethod passes its new request because that request is not selected yet.
            If objReqElem Is Nothing Then objReqElem = SelectedMethodNode
            If objReqElem Is Nothing Then Exit Function
            objStructure = objReqElem.selectSingleNode("pd:" & strStructureType)
            ' Missing pieces are created; e.g. for a request without a response structure the call
            ' adds pd:response-structure and, below, a pd:void inside it, and returns that void.
            If objStructure Is Nothing Then objStructure = rpU.InsertElm(objReqElem, "pd:" & strStructureType, , , rpData.NsActProtD)
            If objStructure Is Nothing Then Exit Function

            objStructElem = objStructure
            ' objStructElem keeps the structure element because objStructure is reused for the
            ' data node.
            objStructure = GetStructureContNode(strStructureType, objReqElem)
            If objStructure Is Nothing Then objStructure = rpU.InsertElm(objStructElem, "pd:void", , , rpData.NsActProtD)
        End If

        EnsureStructureNode = objStructure
    End Function
    'code: 29 ***************************************************************************************************************************
    Private Function GetStructureContNode(strStructureType As String, Optional ByRef objReqElem As IXMLDOMElement = Nothing) As IXMLDOMElement
        'Vrací datový uzel <pd:element>, nebo <pd:void> dané struktury pokud existuje, jinak nothing, aniž by jej vytvořil.
        'Pokud není předán uzel požadavku, pak funkce použije vybranou metodu.

        GetStructureContNode = Nothing
        If objReqElem Is Nothing Then objReqElem = SelectedMethodNode
        If objReqElem Is Nothing Then Exit Function

        Try
            ' A pd:element is preferred over a pd:void, and only the first of each is considered.
            GetStructureContNode = objReqElem.selectSingleNode("pd:" & strStructureType & "/pd:element[1]")
            If GetStructureContNode Is Nothing Then GetStructureContNode = objReqElem.selectSingleNode("pd:" & strStructureType & "/pd:void[1]")
        Catch ex As Exception
        End Try
    End Function

    'code: 26 *************************************************************************************************************************
    Private Function MakeDataRefByProtocolElement(ByRef objProtElem As IXMLDOMElement) As DataRef
        'Vrací odkaz na data podle elementu <pd:void> | <pd:element> v <pd:request-structure> | <pd:response-structure>.
        'Pro <pd:void> vrací DEF:/empty:root.

        MakeDataRefByProtocolElement = GetInitDataRef()
        With MakeDataRefByProtocolElement
            ' Nothing returns the all-empty DataRef from GetInitDataRef.
            If objProtElem Is Nothing Then Exit Function

            If objProtElem.baseName = "void" Then .sNsp = "empty" : .sName = "root" : .sType = "DEF" : Exit Function

            Dim strNs As String = rpU.GetAttribute(objProtElem, "ns")
            Dim strFrom As String = rpU.GetAttribute(objProtElem, "from")

            ' An @from with a colon after at least one character, e.g. 'service:orders', marks a
            ' copied external element: 'service' gives SVC, any other prefix SCH, and the part
            ' after the colon becomes sFrom.
            If InStr(strFrom, ":") > 1 Then     'Obsahuje data referenci odkazující na vnější element
                If rpU.SubstrBefore(strFrom, ":") = "service" Then .sType = "SVC" Else .sType = "SCH"
                .sFrom = rpU.SubstrAfter(strFrom, ":")

            ElseIf rpData.NsActBase64 = strNs Then
                .sType = "DEF" : .sNsp = "base64"

            ElseIf rpData.NsActCsv = strNs Then
                .sType = "DEF" : .sNsp = "csv"

            ElseIf rpData.NsActHex = strNs Then
                .sType = "DEF" : .sNsp = "hex"

            ElseIf rpData.NsActText = strNs Then
                .sType = "DEF" : .sNsp = "text"

            Else : .sType = "SVC" : .sNsp = mstrWsName
            End If

            If objProtElem.baseName = "void" Then .sNsp = "empty" : .sName = "root" : Exit Function
            ' sNsp and sName are finally taken from the ns-prefix and name attributes, replacing
            ' the kind names set above; only sType and sFrom come from the branches. E.g.
            ' ns-prefix 'ord', name 'Item', from 'service:orders' gives 'SVC:orders/ord:Item'.
            .sNsp = rpU.GetAttribute(objProtElem, "ns-prefix")
            .sName = rpU.GetAttribute(objProtElem, "name")

        End With
    End Function
    'code: 27 *************************************************************************************************************************
    Private Function MakeDataItemStringByProtocolElement(ByRef objProtElem As IXMLDOMElement) As String
        'Vrací textový odkaz na data daného elementu z <pd:request|response-structure>

        Dim stcDataRef As DataRef = MakeDataRefByProtocolElement(objProtElem)
        Return GetDataRefSting(stcDataRef)
    End Function
    'code: 94 *************************************************************************************************************************
    Private Function InsertDataElement(ByRef objIntoStructureElem As IXMLDOMElement, strNsp As String, strName As String, strFrom As String) As IXMLDOMElement
        'Vloží data element z odkazovaného protokolu (strFrom = 'service:<jméno>' | 'schema:<jméno>') do uzlu objIntoStructureElem.
        'Vložený element je vždy typu <pd:element>.

        Dim strLocn As String = rpU.GetArrItemText(strFrom.Split(CChar(":")), 1)        'Umístění načítaného protokolu
        ' strFrom is split on ':'; item 0 chooses the protocol kind and item 1 names the protocol
        ' to load, e.g. 'schema:inv' loads the schema protocol 'inv' of the same application.
        Dim objProtDom As New CdatXML      'Objekt načítaného protokolu umístěn na filesystemu
        Dim objElemToInsert As IXMLDOMElement
        Dim objElemNew As IXMLDOMElement

        ' A missing target, prefix or name returns Nothing without loading anything.
        If objIntoStructureElem Is Nothing Or strNsp = "" Or strName = "" Then Exit Function
        Select Case rpU.GetArrItemText(strFrom.Split(CChar(":")), 0)
            Case "service" : objProtDom.Load("prot-ws-protocol", mstrAppName, "", 0, strLocn)
            Case "schema" : objProtDom.Load("prot-sch-protocol", mstrAppName, "", 0, strLocn)
            Case Else : Exit Function
        End Select

        If Not objProtDom.Loaded Then Exit Function

        ' The loaded DOM needs its own selection namespace before the pd: query below.
        SetPdSelectionNs(objProtDom.DOM)
        ' The definition is matched by both name and ns-prefix among the source protocol's
        ' top-level pd:elements.
        objElemToInsert = objProtDom.SelectSingleNode("/*/pd:elements/pd:element[@name='" & strName & "' and @ns-prefix='" & strNsp & "']")
        If objElemToInsert Is Nothing Then Exit Function    'Objekt pro vložení nebyl v odkazovaném protokolu nalezen

        ' A deep clone is appended, leaving the source document unchanged; @from records its
        ' origin so MakeDataRefByProtocolElement can rebuild the SVC or SCH reference.
        objElemNew = objIntoStructureElem.appendChild(objElemToInsert.cloneNode(True))
        objElemNew.setAttribute("from", strFrom)
        ' Occurrence, required and by-type attributes of the definition are dropped on the copy
        ' that becomes the structure's data node.
        If objElemNew.getAttributeNode("multiple") IsNot Nothing Then objElemNew.removeAttribute("multiple")
        If objElemNew.getAttributeNode("multiple-min") IsNot Nothing Then objElemNew.removeAttribute("multiple-min")
        If objElemNew.getAttributeNode("multiple-max") IsNot Nothing Then objElemNew.removeAttribute("multiple-max")
        If objElemNew.getAttributeNode("required") IsNot Nothing Then objElemNew.removeAttribute("required")
        If objElemNew.getAttributeNode("by-type") IsNot Nothing Then objElemNew.removeAttribute("by-type")

        ' A failure while copying dependent definitions only shows a message; the inserted element
        ' is still returned.
        If Not InsertTypeElementsBy(objElemNew, objProtDom.DOM) Then
            MsgBox(rpLang("dlgPutAProtTogether", 2, 5), MsgBoxStyle.OkOnly, rpData.Caption)
        End If

        InsertDataElement = objElemNew
    End Function
    'code: 95 *************************************************************************************************************************
    Private Function InsertTypeElementsBy(ByRef objByElement As IXMLDOMElement, ByRef objFromProtDOM As DOMDocument60) As Boolean
        'Do protokolu přidá definice elementů (atributů), na nichž objByElement závisí přes atributy @ref nebo @type-of,
        'pokud v protokolu ještě nejsou. Definice se přebírají z objFromProtDOM. Totéž se provede rekurzivně pro potomky.

        Dim objXsp As IXMLDOMNodeList               'List závislých potomků
        Dim objElm As IXMLDOMElement                'Závislý potomek
        Dim objDefElm As IXMLDOMElement = Nothing   'Definice nalezená u objByElement, nebo nothing
        Dim objOthElm As IXMLDOMElement = Nothing   'Definice nalezená v objFromProtDOM, nebo nothing
        Dim strParent As String
        Dim strNs As String
        Dim strTypeOf As String
        Dim strName As String
        Dim strRef As String
        Dim strTypePrefix As String
        Dim objParent As IXMLDOMElement
        Dim strRelName As String = ""

        ' Returns True only when this element and every definition and descendant reached
        ' recursively were processed; the first False stops the walk.
        InsertTypeElementsBy = False        'Předpokládám selhání na straně kodéra programu
        If objByElement Is Nothing Or objFromProtDOM Is Nothing Then Exit Function
        If Not objFromProtDOM.documentElement Is Nothing Then
            strNs = rpU.GetAttribute(objByElement, "ns-prefix")
            strTypeOf = rpU.GetAttribute(objByElement, "type-of")
            strName = rpU.GetAttribute(objByElement, "name")
            strRef = rpU.GetAttribute(objByElement, "ref")
            ' IIf evaluates both arguments, so both the pd:elements and pd:attributes containers
            ' of the edited protocol are ensured on every call; the one matching the node kind
            ' receives copied definitions.
            objParent = CType(IIf(objByElement.baseName = "element", Elements, Attributes), IXMLDOMElement)
            If objParent Is Nothing Then Exit Function

            'V atributu @type-of je signatura na element, jeho jméno a jeho NS-prefix
            strParent = CStr("/*/pd:" & objByElement.baseName & "s/pd:" & objByElement.baseName & _
                "[" & IIf(strNs = "", "", "@ns-prefix='" & strNs & "'"))
            ' The path targets the definition list for the node kind, filtered by ns-prefix when
            ' one is set; @ref matches a definition by its exact name.
            If strRef <> "" Then
                strParent = strParent & " and @name='" & strRef & "']"

            ElseIf strTypeOf <> "" Then
                ' A type-of prefix of 't' plus one to four digits, e.g. 't12-address', marks a
                ' generated type name: the definition is found by the part after '-' ('address')
                ' with @by-type='true' and gets a free prefix, e.g. 't3-address'. A 't' prefix
                ' without only digits is matched by full name and the free prefix is put before
                ' the whole value.
                strTypePrefix = rpU.SubstrBefore(strTypeOf, "-")
                If rpU.StartsWith(strTypePrefix, "t") And Len(strTypePrefix) > 1 And Len(strTypePrefix) <= 5 Then
                    If rpU.SelectOnlyDigits(strTypePrefix.Substring(1), False, False, False) = strTypePrefix.Substring(1) Then
                        strParent = strParent & " and substring-after(@name, '-')='" & rpU.SubstrAfter(strTypeOf, "-") & "' and @by-type='true']"
                        strRelName = GetFreeTypePrefix(objByElement.baseName) & rpU.SubstrAfter(strTypeOf, "-")
                    Else : strParent = strParent & " and @name='" & strTypeOf & "']" : strRelName = GetFreeTypePrefix(objByElement.baseName) & strTypeOf
                    End If
                End If

            Else
                ' Without @ref or @type-of there is no definition to look for.
                strParent = ""
            End If

            '------------------------------------------------------------------------------------------------------------------------------
            'Detekce definičního předka objByElement u objByElement a v objFromProtDOM
            'Pokud daný definiční předek neexistuje, pak objDefElm = Nothing
            If strParent <> "" Then
                ' The absolute path is evaluated in the edited protocol, which owns objByElement;
                ' a definition found there is reused and @type-of is pointed at its actual name.
                objDefElm = objByElement.selectSingleNode(strParent)
                If objDefElm IsNot Nothing Then
                    If strRelName <> "" Then    'Pokud se prvek vyhodnotil podle @type-of, aktualizuje se mu @type-of podle nalezeného jména
                        strRelName = rpU.GetAttribute(objDefElm, "name")
                        objByElement.setAttribute("type-of", strRelName)
                    End If
                End If
                ' The same path is looked up in the source protocol.
                objOthElm = objFromProtDOM.selectSingleNode(strParent)
            End If
            '------------------------------------------------------------------------------------------------------------------------------
            'Definiční předek existuje ve zdrojovém protokolu a dosud nebyl nalezen - vkládá se
            If objOthElm IsNot Nothing And objDefElm Is Nothing Then
                ' A definition present only in the source is deep-cloned into the edited
                ' protocol's container, renamed to the free-prefix name when it came from
                ' @type-of, and then processed recursively for its own dependencies.
                objOthElm = objParent.appendChild(objOthElm.cloneNode(True))
                If strRelName <> "" Then    'Pokud se vkládaný prvek vyhodnotil podle @type-of, pak jej jako takový název dostane a aktualizuje se mu @type-of v prototypu
                    objByElement.setAttribute("type-of", strRelName)
                    objOthElm.setAttribute("name", strRelName)
                End If
                InsertTypeElementsBy = InsertTypeElementsBy(objOthElm, objFromProtDOM)
                If Not InsertTypeElementsBy Then Exit Function
            End If

            'rekurze: pro potomky s odkazem na definici
            objXsp = objByElement.selectNodes(".//*[@type-of or @ref]")
            ' Every descendant with @type-of or @ref is handled the same way, so nested references
            ' are pulled in too; definitions already copied are then found in the edited protocol
            ' and not copied again.
            For Each objElm In objXsp
                InsertTypeElementsBy = InsertTypeElementsBy(objElm, objFromProtDOM)
                If Not InsertTypeElementsBy Then Exit Function
            Next
            InsertTypeElementsBy = True     'Celek funkce úspěšně dokončen
        End If

    End Function
    'code: 96 *************************************************************************************************************************
    Private Function ParseDataRefSting(ByRef strDataRef As String) As DataRef
        'type:from/ns:name
        With ParseDataRefSting
            ' Inverse of GetDataRefSting: all fields start empty and stay empty for a blank or
            ' malformed string, which SetSelectedDataNode ignores. E.g. 'SVC:orders/ord:Item'
            ' gives SVC, orders, ord, Item, and 'DEF:/empty:root' gives DEF with an empty sFrom.
            .sNsp = "" : .sName = "" : .sType = "" : .sFrom = ""
            If strDataRef = "" Then Exit Function  'Zadaný text je prázdný
            'Zadaný formát popisu neodpovídá
            If rpU.SubstrBefore(strDataRef, ":") = "" Or rpU.SubstrAfter(strDataRef, ":") = "" _
                Or rpU.SubstrAfter(rpU.SubstrAfter(strDataRef, "/"), ":") = "" _
                Or InStr(rpU.SubstrBefore(strDataRef, "/"), ":") <= 0 Then Exit Function

            Dim strsSeparator() As String
            ' A split that yields fewer parts than expected throws, and the result is marked ERR.
            Try
                strsSeparator = Split(rpU.SubstrBefore(strDataRef, "/"), ":")
                .sType = strsSeparator(0)
                .sFrom = strsSeparator(1)
                strsSeparator = Split(rpU.SubstrAfter(strDataRef, "/"), ":")
                .sNsp = strsSeparator(0)
                .sName = strsSeparator(1)
            Catch ex As Exception : .sType = "ERR"

            End Try
        End With

    End Function
    'code: 97 *************************************************************************************************************************
    Private Function GetDataRefSting(ByRef stcDataRef As DataRef) As String
        ' Fields are joined as 'sType:sFrom/sNsp:sName' with no escaping, e.g. DEF, empty, text,
        ' root give 'DEF:/text:root'.
        With stcDataRef : Return .sType & ":" & .sFrom & "/" & .sNsp & ":" & .sName : End With
    End Function
    'code: 98 *************************************************************************************************************************
    Private Function GetInitDataRef() As DataRef
        ' All four fields are set to empty strings.
        Dim stcDataRef As DataRef
        stcDataRef.sType = ""
        stcDataRef.sFrom = ""
        stcDataRef.sName = ""
        stcDataRef.sNsp = ""
        Return stcDataRef
    End Function
    'code: 25 ***************************************************************************************************************************
    Private Sub SetPdSelectionNs(Optional ByRef objProtDom As DOMDocument60 = Nothing)
        'Na objekt protokolu nastaví selections namespaces.

        If objProtDom Is Nothing Then objProtDom = mobjProtocol.DOM
        ' Binds the pd prefix used by the XPath queries to the protocol namespace; it defaults to
        ' the edited DOM, and InsertDataElement passes the source protocol's DOM.
        objProtDom.setProperty("SelectionNamespaces", "xmlns:pd='" & rpData.NsActProtD & "'")
    End Sub
    'code: 19 ***************************************************************************************************************************
    Private Function GetElemQName(ByRef objElm As IXMLDOMElement) As String
        'Vrací  "<ns-prefix>:<name>" nebo "" když není ns-prefix definován
        Dim strFrom As String = rpU.GetAttribute(objElm, "ns-prefix")

        ' Returns the ns-prefix and name joined by ':', or an empty string when no ns-prefix is
        ' set.
        If objElm Is Nothing Then Return strFrom
        Return CStr(IIf(strFrom = "", "", strFrom & ":" & rpU.GetAttribute(objElm, "name")))
    End Function
    'code: 99 *************************************************************************************************************************
    Private Function GetFreeTypePrefix(Optional strDefType As String = "element") As String
        ' Tries 't1-' to 't1000-' and returns the first prefix that no definition name of the
        ' given kind starts with; e.g. with t1-a and t2-b present it returns 't3-'. An empty kind,
        ' all thousand taken or a query error give an empty string.
        Dim lngPrefNr As Long

        GetFreeTypePrefix = ""
        If strDefType = "" Then Exit Function
        Try
            For lngPrefNr = 1 To 1000
                If mobjProtocol.SelectSingleNode("/*/pd:" & strDefType & "s/pd:" & strDefType & "[starts-with(@name, 't" & CStr(lngPrefNr) & "-')]") Is Nothing Then
                    Return "t" & CStr(lngPrefNr) & "-"
                End If
            Next
        Catch ex As Exception : End Try

    End Function
    'code: 102 ************************************************************************************************************************
    Private Function GetProtRequestsGroupElement(Optional strGrName As String = "") As IXMLDOMElement
        'Vrací nalezenou skupinu požadavků podle názvu (při prázdném názvu první skupinu),
        'pokud skupina neexistuje, pak ji vytvoří a vrací odkaz na ni,
        'pokud není načten protokol nebo se vložení nepodaří, vrací Nothing.

        If Not mobjProtocol.Loaded Then Exit Function
        ' Without a loaded document there is no group to return.
        If mobjProtocol.DocumentElement Is Nothing Then Exit Function
        ' An empty name takes the first group by position, otherwise the group with that exact
        ' name.
        GetProtRequestsGroupElement = mobjProtocol.SelectSingleNode( _
            "/pd:service-protocol/pd:requests/pd:requests-group[" & IIf(strGrName = "", "1", "@name='" & strGrName & "'") & "]")
        ' A missing group is appended to pd:requests, named 'main' when no name was given.
        If GetProtRequestsGroupElement Is Nothing Then
            'Nenalezen uzel se jménem požadované skupiny, vytvoř danou skupinu a vrať ji
            If strGrName = "" Then strGrName = "main"
            GetProtRequestsGroupElement = rpU.InsertElm(mobjProtocol.SelectSingleNode("/pd:service-protocol/pd:requests"), _
                   "pd:requests-group", , , "http://www.alvaro.com/actions/protocol-description")
            If GetProtRequestsGroupElement Is Nothing Then Exit Function
            GetProtRequestsGroupElement.setAttribute("name", strGrName)
        End If
    End Function
    '-----------------------------------------------------------------------------------------------------------------------------------------
    ' Rozhraní ----------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'code: 35 ***************************************************************************************************************************
    Private Function PossibleToClose() As Boolean
        'Vrací skutečnost, může-li se protokol zavřít, nebo ne. Při neuložených změnách se uživatele ptá na uložení;
        'pokud uložení selže nebo uživatel zavření zruší, pak se nezavře.

        If Not mblnAnyChange Then Return True  'Při otevření okna nebo po uložení bez následné editace není co ukládat
        ' Yes closes only if the save succeeds, No discards the edits, and Cancel keeps the dialog
        ' open.
        Select Case MsgBox(rpLang("dlgPutAProtTogether", 2, 6), MsgBoxStyle.YesNoCancel, rpData.Caption)
            Case MsgBoxResult.Yes : Return SaveProtocol()
            Case MsgBoxResult.No : Return True
            Case Else : Return False
        End Select
    End Function
    'code: 33 ***************************************************************************************************************************
    Private Sub SelectMethodItemByName(strName As String)
        Dim lngItem As Long
        ' Matching is case-insensitive under Option Compare Text and a missing name clears the
        ' selection. Setting SelectedIndex raises SelectedIndexChanged, which refreshes the method
        ' fields when mblnDrivs is True.
        If strName = "" Then lstMethods.SelectedIndex = -1 : Exit Sub
        For lngItem = 0 To lstMethods.Items.Count - 1
            If lstMethods.Items(lngItem) = strName Then lstMethods.SelectedIndex = lngItem : Exit Sub
        Next
        lstMethods.SelectedIndex = -1
    End Sub
    'code: 36 ***************************************************************************************************************************
    Private Sub SelectParamItemByName(strName As String)
        'Vybere položku v listboxu podle daného jména. Při prázdném názvu se výběr zruší.

        Dim lngItem As Long
        ' Parameter list counterpart; no field refresh follows, because the parameter
        ' SelectedIndexChanged handler does nothing beyond its guard.
        If strName = "" Then lstParemeters.SelectedIndex = -1 : Exit Sub
        For lngItem = 0 To lstParemeters.Items.Count - 1
            If lstParemeters.Items(lngItem) = strName Then lstParemeters.SelectedIndex = lngItem : Exit Sub
        Next
        lstParemeters.SelectedIndex = -1
    End Sub
    'code: 37 ***************************************************************************************************************************
    Private Sub MarkClosed()
        ' Drops the edited document and cached settings and mutes events; mblnSaved is kept so
        ' ProtSaved can be read after the dialog is hidden, and mblnOpened False makes the next
        ' Activated refresh again.
        mobjProtocol = New CdatXML
        mobjProtDataElm = Nothing
        mblnAnyChange = False
        mblnOpened = False
        mblnDrivs = False
        mstrAppName = ""
        mstrWsName = ""

    End Sub
    '-----------------------------------------------------------------------------------------------------------------------------------------
    'RWS - Protocol - Atributy a vlastnosti formuláře  --------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private ReadOnly Property ProtLoaded As Boolean
        Get
            Return mobjProtocol.Loaded
        End Get
    End Property
    ''' <summary>
    ''' Tells whether the last SaveProtocol call succeeded.
    ''' </summary>
    Public ReadOnly Property ProtSaved As Boolean
        Get
            Return mblnSaved
        End Get
    End Property
    Private ReadOnly Property ProtDocElement As IXMLDOMElement
        Get
            If Not mobjProtocol.Loaded Then Return Nothing
            Return mobjProtocol.DocumentElement
        End Get
    End Property
    Private ReadOnly Property SelectedMethodName() As String
        Get
            ' With SelectedIndex -1 the indexer throws, which yields an empty name.
            Try : Return CStr(lstMethods.Items(lstMethods.SelectedIndex))
            Catch ex As Exception : Return ""
            End Try
        End Get
    End Property
    Private ReadOnly Property SelectedMethodNode() As IXMLDOMElement
        Get
            ' Looked up on every access by the list text, so it follows DOM changes but runs
            ' GetMethodNode each time.
            Return GetMethodNode(SelectedMethodName)
        End Get
    End Property
    Private ReadOnly Property MethodNodeList As IXMLDOMNodeList
        Get
            ' Requests from all groups with a non-empty name, in document order.
            Try : Return mobjProtocol.SelectNodes("/pd:service-protocol/pd:requests/pd:requests-group/pd:request[@name[.!='']]")
            Catch ex As Exception : Return Nothing
            End Try
        End Get
    End Property
    Private ReadOnly Property SelectedMethodButOneName() As String
        Get
            Try
                ' E.g. with items A, B, C: B selected gives C, C selected gives B, and no
                ' selection gives A; a single selected item or an empty list gives an empty
                ' string.
                If lstMethods.SelectedIndex + 1 < lstMethods.Items.Count Then
                    Return CStr(lstMethods.Items.Item(lstMethods.SelectedIndex + 1))      'Byl vybrán nějaký další prvek
                ElseIf lstMethods.SelectedIndex > 0 Then
                    Return CStr(lstMethods.Items.Item(lstMethods.SelectedIndex - 1))      'Byl vybrán poslední prvek
                Else : Return ""
                End If
            Catch ex As Exception : Return ""
            End Try
        End Get
    End Property
    Private ReadOnly Property SelectedParamName() As String
        Get
            Try : Return CStr(lstParemeters.Items(lstParemeters.SelectedIndex))
            Catch ex As Exception : Return ""
            End Try
        End Get
    End Property
    Private ReadOnly Property SelectedParamNode() As IXMLDOMElement
        Get
            Return GetParamNode(SelectedParamName, "")
        End Get
    End Property

    Private ReadOnly Property ParamNodeList As IXMLDOMNodeList
        Get
            ' Only parameters in the request structure with non-empty names; Nothing when no
            ' method is selected.
            Try : Return SelectedMethodNode.selectNodes("pd:request-structure/pd:param[@name[.!='']]")
            Catch ex As Exception : Return Nothing
            End Try
        End Get
    End Property
    Private ReadOnly Property SelectedParamButOneName() As String
        Get
            Try
                If lstParemeters.SelectedIndex + 1 < lstParemeters.Items.Count Then
                    Return CStr(lstParemeters.Items.Item(lstParemeters.SelectedIndex + 1))      'Byl vybrán nějaký další prvek
                ElseIf lstParemeters.SelectedIndex > 0 Then
                    Return CStr(lstParemeters.Items.Item(lstParemeters.SelectedIndex - 1))      'Byl vybrán poslední prvek
                Else : Return ""
                End If
            Catch ex As Exception : Return ""
            End Try
        End Get
    End Property
    Private ReadOnly Property Elements() As IXMLDOMElement
        Get
            ' The definitions container is created under the root when missing, so copied
            ' definitions always have a destination.
            Dim elmX As IXMLDOMElement = mobjProtocol.SelectSingleNode("/*/pd:elements")
            If elmX Is Nothing Then elmX = rpU.InsertElm(mobjProtocol.DocumentElement, "pd:elements", , , rpData.NsActProtD)
            Return elmX
        End Get
    End Property
    Private ReadOnly Property Attributes() As IXMLDOMElement
        Get
            Dim elmX As IXMLDOMElement = mobjProtocol.SelectSingleNode("/*/pd:attributes")
            If elmX Is Nothing Then elmX = rpU.InsertElm(mobjProtocol.DocumentElement, "pd:attributes", , , rpData.NsActProtD)
            Return elmX
        End Get
    End Property


    '-----------------------------------------------------------------------------------------------------------------------------------------
    'RWS - Protocol - Formulář - Ovládací prvky ---------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddMethod.Click
        ' Edit handlers return early while mblnDrivs is False, so they have no effect before the
        ' first full refresh or after MarkClosed.
        If Not mblnDrivs Then Exit Sub
        Call AddMethod()
    End Sub
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditMethod.Click
        ' The change flag is set after the call whatever the user chose.
        Call EditMethodName() : mblnAnyChange = True
    End Sub
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveMethod.Click
        If Not mblnDrivs Then Exit Sub
        Call RemoveMethod()
    End Sub
    ''' <summary>
    ''' A click on the already selected item raises no SelectedIndexChanged, so the mouse handler
    ''' refreshes too.
    ''' </summary>
    Private Sub lstMethods_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lstMethods.MouseClick
        If Not mblnDrivs Then Exit Sub
        Call RefreshMethodFieds()
    End Sub

    Private Sub lstMethods_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstMethods.SelectedIndexChanged
        If Not mblnDrivs Then Exit Sub
        Call RefreshMethodFieds()
    End Sub
    Private Sub cmdAddParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAddParam.Click
        If Not mblnDrivs Then Exit Sub
        ' Adding is followed by the properties dialog for the selected parameter; if adding was
        ' cancelled it opens for whichever parameter is selected, or does nothing when none is.
        Call AddParameter() : Call EditParameterProps()
    End Sub
    Private Sub cmdEditParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEditParam.Click
        Call EditParameterProps() : mblnAnyChange = True
    End Sub
    Private Sub cmdRemoveParam_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemoveParam.Click
        If Not mblnDrivs Then Exit Sub
        Call RemoveParam()

    End Sub
    Private Sub lstParameters_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstParemeters.SelectedIndexChanged
        If Not mblnDrivs Then Exit Sub
    End Sub
    ''' <summary>
    ''' Each keystroke writes the root address-location and marks the protocol changed.
    ''' </summary>
    Private Sub txtServiceUrl_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtServiceUrl.TextChanged
        If Not mblnDrivs Then Exit Sub
        Call SetServiceFeature(mobjProtocol.DocumentElement, "address-location", txtServiceUrl.Text)
        mblnAnyChange = True
    End Sub
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' A mouse click raises Click with MouseEventArgs, so a plain EventArgs means a keyboard
        ' trigger. With changes pending, only Yes continues, and that path closes without calling
        ' SaveProtocol.
        If e.ToString = "System.EventArgs" And mblnAnyChange Then  'potvrzeno stiskem ENTER
            If MsgBox(rpLang("dlgPutAProtTogether", 2, 7), MsgBoxStyle.YesNoCancel, rpData.Caption) <> MsgBoxResult.Yes Then Exit Sub

        ElseIf mblnAnyChange Then  'potvrzeno stiskem tlačítka 'Uložit protokol', pak došlo ke změne obsahu
            ' A mouse click with pending changes saves first and stays open if the save fails.
            If Not SaveProtocol() Then Exit Sub

        End If
        ' The form is hidden, not disposed, so the same instance can be reused by a later
        ' EstablishNewProtocol or LoadProtocol.
        Call MarkClosed()
        Hide()
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        If Not PossibleToClose() Then Exit Sub      'Ptám se, zda mohu protokol zavřít
        Call MarkClosed()
        Hide()
    End Sub
    Private Sub dlgPutAProtTogether_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        'Při zavírání okna se podle stavu dat v objektu protokolu nabídne jejich uložení.
        If Not mblnDrivs Then e.Cancel = True : Exit Sub
        ' While events are muted the window refuses to close; otherwise unsaved changes are
        ' offered for saving, and a failed save or Cancel keeps it open.
        If Not PossibleToClose() Then e.Cancel = True : Exit Sub  'Ptá se, zda je protokol zavíratelný a nutnost uložení dat a pokud ano pak jej uloží
        Call MarkClosed()

    End Sub
    Private Sub dlgPutAProtTogether_Load(sender As Object, e As EventArgs) Handles Me.Load
    End Sub
    ''' <summary>
    ''' The first activation after opening or after MarkClosed drops the cached settings element so
    ''' data items are reread, then fills the form and enables events.
    ''' </summary>
    Private Sub dlgPutAProtTogether_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If Not mblnOpened Then
            mobjProtDataElm = Nothing
            Call RefreshDialogByProtocol(True)
        End If
    End Sub

    ''' <summary>
    ''' Choosing a combo item rewrites the request or response data node of the selected method.
    ''' </summary>
    Private Sub cmbInputData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbInputData.SelectedIndexChanged
        If Not mblnDrivs Then Exit Sub
        Call SetSelectedDataNode("input")
    End Sub

    Private Sub cmbOutputData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbOutputData.SelectedIndexChanged
        If Not mblnDrivs Then Exit Sub
        Call SetSelectedDataNode("output")
    End Sub
    ''' <summary>
    ''' Delete removes the selected method after confirmation, without the mblnDrivs check.
    ''' </summary>
    Private Sub lstMethods_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstMethods.KeyUp
        If e.KeyCode = Keys.Delete Then Call RemoveMethod()
    End Sub
    ''' <summary>
    ''' Delete removes the selected parameter immediately.
    ''' </summary>
    Private Sub lstParemeters_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lstParemeters.KeyUp
        If e.KeyCode = Keys.Delete Then Call RemoveParam()
    End Sub
    ''' <summary>
    ''' Writes address-location into the selected method's own pd:service-features, creating that
    ''' element when missing.
    ''' </summary>
    Private Sub txtRelUrl_TextChanged(sender As Object, e As EventArgs) Handles txtRelUrl.TextChanged
        If Not mblnDrivs Then Exit Sub
        Call SetServiceFeature(SelectedMethodNode, "address-location", txtRelUrl.Text)
        mblnAnyChange = True
    End Sub
    ''' <summary>
    ''' Error location and detail are attributes of the method's pd:response-structure.
    ''' </summary>
    Private Sub txtErrLocn_TextChanged(sender As Object, e As EventArgs) Handles txtErrLocn.TextChanged
        If Not mblnDrivs Then Exit Sub
        rpU.SetChildAndAttr(SelectedMethodNode, "pd:response-structure", "error-location", txtErrLocn.Text)
        mblnAnyChange = True
    End Sub
    Private Sub txtErrDetl_TextChanged(sender As Object, e As EventArgs) Handles txtErrDetl.TextChanged
        If Not mblnDrivs Then Exit Sub
        rpU.SetChildAndAttr(SelectedMethodNode, "pd:response-structure", "error-detail", txtErrDetl.Text)
        mblnAnyChange = True
    End Sub
    ''' <summary>
    ''' The XPath targets the enclosing pd:requests-group, which every request in it shares, so the
    ''' edit renames that group rather than moving this one method.
    ''' </summary>
    Private Sub txtGroup_TextChanged(sender As Object, e As EventArgs) Handles txtGroup.TextChanged
        If Not mblnDrivs Then Exit Sub
        rpU.SetChildNdAttr(SelectedMethodNode, "ancestor::pd:requests-group", "name", txtGroup.Text)
        mblnAnyChange = True
    End Sub
End Class
