Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

''' <summary>
''' Builds the menu, list, form and template files of one role from that role's XDS document. Most
''' members do nothing until SetContent has accepted a role element. Errors are collected in
''' mobjError, and each sequence stops at the first one or when the wizard stop is requested.
''' Language labels are written by setting NextLangCode and then LabelLang or DescrLang for that
''' code, in that order.
''' </summary>
Friend Class CblvCrpSingleRole
	' Class CblvCrpSingleRole                                               *
	' CReplic package                                                       *
	' Transformation data for one concret Role                              *
	'-----------------------------------------------------------------------*

	' List with languages codes supported in applications; format: ",cs,en," or ",1,2," (if is numeric)
    Private mstrLangsList() As String = Nothing
	' Reflected element of XML Schema from main configuration file
	Private mobjRoleElement As IXMLDOMElement
	' Reflected XDS dat file
	Private mobjRoleDatXDS As New CdatXDS
	' Was role node set?
	Private mblnWasSet As Boolean
	' Error object
	Private mobjError As New CError
	' If object variable mobjXDS was here set at least once
	Private mblnWasXDSLoaded As Boolean
	' If role was newly added in version update
	Private mblnNewInVersion As Boolean = False

    ''' <summary>
    ''' Both CreateDocsInGroups and CreateAppsMappsMenu load the role-menus file that
    ''' CreateRoleTblSgmStrMenus saves. That method must have run and saved for this role first;
    ''' otherwise the Load fails, its error is adopted and the chain stops at that step. Each step
    ''' runs only while mobjError.Number is still 0, so the first failure, or a wizard stop, skips
    ''' everything after it.
    ''' </summary>
    Public Sub CreateDocListsAndTables()
        ' General method, which sequentially calls others and make needed lists and tables

        If mblnWasSet = False Then Exit Sub

        ' Creates a list with documents for each role for CreateRoleForms function
        Call CreateDocumentList()
        If mobjError.Number <> 0 Then Exit Sub

        ' Creates a list with interfaces for each role
        Call CreateInterfaceList()
        If mobjError.Number <> 0 Then Exit Sub

        ' Creates a list of roles in groups in menu form
        Call CreateDocsInGroups()
        If mobjError.Number <> 0 Then Exit Sub

        ' Creates apps-maps menu
        Call CreateAppsMappsMenu()
        If mobjError.Number <> 0 Then Exit Sub

        ' Make new document/interface select menu list
        Call CreateNewDocSelect()
        If mobjError.Number <> 0 Then Exit Sub

        ' Create drop-down lists in form
        Call CreateDropdownLists()
        If mobjError.Number <> 0 Then Exit Sub
    End Sub

    ''' <summary>
    ''' Writes role-info with the role type and Id in basics and an empty tool-restricts node. A
    ''' save failure is adopted into mobjError.
    ''' </summary>
    Public Sub CreateRoleInfoFile()
        ' Creates RoleInfo.XML file for all other modules and other uses (dat-xds.ZIP)

        Dim objRoleInfo As New CdatXML
        Dim objItemElm As IXMLDOMElement


        ' New document for new file
        Call objRoleInfo.SetAsNew("role-info", RoleSubFolder)
        Call objRoleInfo.InsertDocumentElement("role-info")

        ' Basic info
        objItemElm = objRoleInfo.AppendNewElement("basics")
        objItemElm.setAttribute("type", TypeOfDistance)
        ' number holds the role Id exactly as read from the id child.
        objItemElm.setAttribute("number", Id)

        ' Insert node with restrictions
        objItemElm = objRoleInfo.AppendNewElement("tool-restricts")

        ' Save file
        If objRoleInfo.Save() = False Then
            mobjError.AdoptContent(objRoleInfo.RpError)
        End If
    End Sub

    ''' <summary>
    ''' Builds role-menus: for every document, a structure menu and the key, descendant, view, area,
    ''' maps and meta data menus; for every interface, a structure menu and a key menu. The file is
    ''' saved only at the end, so any failure or stop leaves it unsaved.
    ''' </summary>
    Public Sub CreateRoleTblSgmStrMenus()
        ' Creates one large menu file for the role with main structure items for serparate documents

        ' Creates correct update condition and repairs some special update conditions 
        ' like views in view tables because they must be showed in create-all mode 
        ' even if references are not updated in version update

        Dim objDocDefNodes As IXMLDOMNodeList
        Dim objDocDefElement As IXMLDOMElement
        Dim objIfcDefNodes As IXMLDOMNodeList
        Dim objIfcDefElement As IXMLDOMElement
        Dim objXMLDoc As New CdatXML
        Dim strObligTblcond As String = ""
        Dim strTestCodes() As String
        Dim lngCycle As Long
        Dim objSegment As CblvCrpXDSSegment
        Dim objRoleMenu As CblvCrpMenu


        ' If not member of CRP package do nothing
        If Me.mblnWasSet = False Then Exit Sub

        ' Create new document for all interfaces definitions
        Call objXMLDoc.SetAsNew("role-menus", Me.RoleSubFolder)

        ' With an empty condition, strObligTblcond stays empty and every final document is
        ' processed. The extra view types are added only for documents; the interface loop below
        ' uses Me.UpdateCondition unchanged.
        If Me.UpdateCondition <> "" Then

            ' Add document types of updated views to the update condition
            strTestCodes = RpTransfer.rpSettings.configVer.NoneUpdatingDbTypesOfUpdViews
            ' An empty array has UBound -1, so in that case the condition is used as it stands.
            If UBound(strTestCodes) >= 0 Then
                ' The update condition is an XPath predicate, and extra name tests are spliced in
                ' before its closing bracket. For example, "[@upd='1']" with codes A and B becomes
                ' "[@upd='1' or name='A' or name='B']". Every "]" is stripped and a single one is
                ' added back, so this expects a condition whose only "]" is the closing one.
                strObligTblcond = Replace(Me.UpdateCondition, "]", "")
                For lngCycle = 0 To UBound(strTestCodes)
                    strObligTblcond = strObligTblcond & " or name='" & strTestCodes(lngCycle) & "'"
                Next
                strObligTblcond = strObligTblcond & "]"
            Else
                strObligTblcond = Me.UpdateCondition
            End If

        End If

        ' Initial definitions
        objDocDefNodes = Me.XDSDocument.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & strObligTblcond)
        ' One segment object and one menu object serve every document and interface; each pass
        ' re-points them with SetContent and SetMainMenuIn.
        objSegment = New CblvCrpXDSSegment
        objRoleMenu = New CblvCrpMenu

        ' Go through all role documents
        For Each objDocDefElement In objDocDefNodes

            Call objSegment.SetContent(objDocDefElement)

            Call My.Forms.frmMain.WizardChangeLastItem("Tvorba menu pro dokument " & objSegment.Label)

            ' Create document doc menus and structure menu
            With objRoleMenu
                    ' The menu name and the title are both the document's name; True passed here,
                    ' unlike in the auxiliary menus.
                    If .SetMainMenuIn(objXMLDoc.DOM, RpTransfer.rpU.GetChildNdText(objDocDefElement, "name"), "segments", "doc-menus", RpTransfer.rpU.GetChildNdText(objDocDefElement, "name"), True, Me.RoleSubFolder) = False Then

                        ' Report error
                        mobjError.AdoptContent(objRoleMenu.RpError)
                        Exit Sub
                    End If
            End With

            ' Create structure menu in this form-menu
            Call objSegment.ReflectInMenus(objRoleMenu, Nothing, "", False, Me)

            ' Close the document menu
            If objRoleMenu.CloseMainMenu = False Then

                ' Report error
                mobjError.AdoptContent(objRoleMenu.RpError)
                Exit Sub
            End If

            ' ========================
            '  Make auxiliary menus
            ' ========================

            ' MENU TO SELECT KEY
            If Me.CreateKeySelectMenu(objDocDefElement, objXMLDoc.DOM, False) = False Then Exit Sub

            ' NEW DESCENDANT MENU
            If Me.CreateNewDescndMenu(objDocDefElement, objXMLDoc.DOM) = False Then Exit Sub

            ' VIEW SELECT MENU
            If Me.CreateViewSelectMenu(objDocDefElement, objXMLDoc.DOM) = False Then Exit Sub

            ' AREA SELECT MENU
            If Me.CreateAreaSelectMenu(objDocDefElement, objXMLDoc.DOM) = False Then Exit Sub

            ' MAPS SELECT MENU
            If Me.CreateMapsSelectMenu(objDocDefElement, objXMLDoc.DOM) = False Then Exit Sub

            ' META DATA MENU
            If Me.CreateMetaDataMenu(objDocDefElement, objXMLDoc.DOM) = False Then Exit Sub

            ' DoEvents lets the wizard window handle pending input, such as the stop request,
            ' before the flag is read.
            Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                Exit Sub
            End If
        Next

        ' Initial definitions of interfaces
        objIfcDefNodes = Me.XDSDocument.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef" & Me.UpdateCondition)

        ' Go through all interfaces given in
        For Each objIfcDefElement In objIfcDefNodes

            ' Interfaces pass True to ReflectInMenus and get only the key menu, not the other
            ' auxiliary menus.
            Call objSegment.SetContent(objIfcDefElement)

            ' Create interface doc menus and structure menu
            With objRoleMenu
                    If .SetMainMenuIn(objXMLDoc.DOM, RpTransfer.rpU.GetChildNdText(objIfcDefElement, "name"), "segments", "doc-menus", RpTransfer.rpU.GetChildNdText(objIfcDefElement, "name"), True, Me.RoleSubFolder) = False Then

                        ' Report error
                        mobjError.AdoptContent(objRoleMenu.RpError)
                        Exit Sub
                    End If
            End With

            ' Create structure menu in this form-menu
            Call objSegment.ReflectInMenus(objRoleMenu, Nothing, "", True, Me)

            ' Close the document menu
            If objRoleMenu.CloseMainMenu = False Then

                ' Report error
                mobjError.AdoptContent(objRoleMenu.RpError)
                Exit Sub
            End If

            ' ========================
            '  Make auxiliary menus
            ' ========================

            ' MENU TO SELECT KEY
            If Me.CreateKeySelectMenu(objIfcDefElement, objXMLDoc.DOM, True) = False Then Exit Sub

            Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                Exit Sub
            End If
        Next

        ' Save prepared file
        If objXMLDoc.Save = False Then
            mobjError.AdoptContent(objXMLDoc.RpError)
        End If
    End Sub

    ''' <summary>
    ''' Returns True only when the key menu was opened and closed without error. Every selectable
    ''' segment gives two items: _use, which takes the parent key through key-dad-path, and _go,
    ''' which opens the linked document menu through foreign-dad-path. With no selectable segment, a
    ''' single disabled no_poss item is added instead.
    ''' </summary>
    Private Function CreateKeySelectMenu(ByRef objDocDefElement As IXMLDOMElement, _
                                         ByRef objMenuDocument As DOMDocument60, _
                                         ByRef blnForInterface As Boolean) As Boolean
        ' Make select key menu for whole document or interface; used in main subfunction

        Dim objAvSgmNodes As IXMLDOMNodeList
        Dim objMappedSgmElm As IXMLDOMElement
        Dim objKeyMenu As CblvCrpMenu
        Dim objKeyMenuElement As IXMLDOMElement
        Dim strMappedDocName As String
        Dim strLblWays() As String
        Dim blnOfferKey As Boolean
        Dim strMenuElmName As String
        Dim lngCycle As Long
        Dim intSuffix As Short

        With RpTransfer.rpU

            ' Get name of element
            strMenuElmName = .GetChildNdText(objDocDefElement, "name")

            ' Get list of all directly mappable elements available for CRUDS-SELECT-KEY
            objAvSgmNodes = objDocDefElement.selectNodes("content//*[@select-node='select' or @select-node='both']")

            ' Make submenu with just one form (stored in frmKeyMenu)
            objKeyMenu = New CblvCrpMenu
            With objKeyMenu
                If .SetMainMenuIn(objMenuDocument, strMenuElmName, "key_select", "doc-menus", strMenuElmName, False, Me.RoleSubFolder) = False Then

                    ' Report error
                    mobjError.AdoptContent(objKeyMenu.RpError)
                    CreateKeySelectMenu = False
                    Exit Function

                Else
                    ' Insert here label
                    objKeyMenuElement = .SetSubItem("document_label")
                    objKeyMenuElement.setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 1, 1, 1, True) & RpTransfer.rpU.GetChildNdText(objDocDefElement, "label"))

                    ' Go through languages
                    For lngCycle = 1 To UBound(Me.AppLangsArr)
                        ' Index 0 of AppLangsArr is covered by the plain label set above, so only
                        ' the other languages are written here.
                        Call RpTransfer.rXdU.SetLangProperty(objKeyMenuElement, Me.AppLangsArr(lngCycle), "label", _
                                                             RpTransfer.rpLang("CblvCrpSingleRole", 1, 1, 1, True, Me.AppLangsArr(lngCycle)) & _
                                                             RpTransfer.rXdU.GetLangProperty(objDocDefElement, "label", Me.AppLangsArr(lngCycle), True))
                    Next

                End If
            End With

            ' Make menu for every defined segment
            intSuffix = 101
            For Each objMappedSgmElm In objAvSgmNodes

                ' Get dad path of corresponding document on module level
                strMappedDocName = RpTransfer.rXdU.GetDocumentNameFromXDSPath(objMappedSgmElm.getAttribute("xsource-way"))

                ' Get label ways together with all language suffixes
                strLblWays = Me.GetSegmentLabelWaysInDocument(objMappedSgmElm)


                '--------------------
                ' FIRST ITEM ENABLES
                '--------------------
                ' Create first item for using parent key
                With objKeyMenu
                    ' Right(intSuffix, 2) turns the counter into a zero-padded two-digit suffix:
                    ' 101 gives "01" and 102 gives "02". This keeps the _use and _go names of each
                    ' segment distinct for up to 99 segments.
                    objKeyMenuElement = .SetSubItem("sel_key_" & Right(intSuffix, 2) & "_use")
                    objKeyMenuElement.setAttribute("label", strLblWays(0) & RpTransfer.rpLang("CblvCrpSingleRole", 1, 2, 1, True))
                    For lngCycle = 1 To UBound(Me.AppLangsArr)
                        Call RpTransfer.rXdU.SetLangProperty(objKeyMenuElement, Me.AppLangsArr(lngCycle), "label", _
                                                             strLblWays(lngCycle) & RpTransfer.rpLang("CblvCrpSingleRole", 1, 2, 1, True, Me.AppLangsArr(lngCycle)), _
                                                             False)
                    Next
                    objKeyMenuElement.setAttribute("action", "useParentKey()")
                    objKeyMenuElement.setAttribute("available", "true")
                    ' Use key-dad-path because it correctly takes master path in master segment which is not allowed to be mapped or linked
                    objKeyMenuElement.setAttribute("dad-path", objMappedSgmElm.getAttribute("key-dad-path"))
                    objKeyMenuElement.setAttribute("icon", RpTransfer.rXdU.IconName(objMappedSgmElm.getAttribute("icon")))
                    objKeyMenuElement.setAttribute("specification", strMappedDocName)
                End With

                '----------------------
                ' SECOND ITEM PRESENTS
                '----------------------
                ' Create second item for displaying links to another documents
                With objKeyMenu
                    objKeyMenuElement = .SetSubItem("sel_key_" & Right(intSuffix, 2) & "_go")
                    objKeyMenuElement.setAttribute("label", strLblWays(0) & RpTransfer.rpLang("CblvCrpSingleRole", 1, 3, 1, True))
                    For lngCycle = 1 To UBound(Me.AppLangsArr)
                        Call RpTransfer.rXdU.SetLangProperty(objKeyMenuElement, Me.AppLangsArr(lngCycle), "label", _
                                                             strLblWays(lngCycle) & RpTransfer.rpLang("CblvCrpSingleRole", 1, 3, 1, True, Me.AppLangsArr(lngCycle)), _
                                                             False)
                    Next
                    objKeyMenuElement.setAttribute("available", "true")
                    objKeyMenuElement.setAttribute("dad-path", objMappedSgmElm.getAttribute("foreign-dad-path"))
                    objKeyMenuElement.setAttribute("icon", RpTransfer.rXdU.IconName(objMappedSgmElm.getAttribute("icon")))
                    objKeyMenuElement.setAttribute("type", "menu")
                    objKeyMenuElement.setAttribute("menu", strMappedDocName)
                    ' The separate menu path is the mapped document's name followed by the
                    ' configured doc-menus file name.
                    objKeyMenuElement.setAttribute("separ-path", strMappedDocName & "/" & RpTransfer.rpSettings.System_Renamed.FlOutputRolesDocMenus)
                End With

                intSuffix += 1

                ' Set this flag in any case
                blnOfferKey = True
            Next

            ' blnOfferKey is set on any pass of the loop, so this notice appears only when no
            ' segment has select-node select or both.
            If blnOfferKey = False Then
                ' There is no possibility to select key so report it

                With objKeyMenu
                    objKeyMenuElement = .SetSubItem("no_poss")
                    ' The first text depends on whether the menu is for an interface or a
                    ' document; the second text is shared.
                    objKeyMenuElement.setAttribute("label", IIf(blnForInterface, RpTransfer.rpLang("CblvCrpSingleRole", 1, 4, 1, True), RpTransfer.rpLang("CblvCrpSingleRole", 1, 4, 2, True)) & RpTransfer.rpLang("CblvCrpSingleRole", 1, 4, 3, True))
                    For lngCycle = 1 To UBound(Me.AppLangsArr)
                        Call RpTransfer.rXdU.SetLangProperty(objKeyMenuElement, Me.AppLangsArr(lngCycle), "label", _
                                                             IIf(blnForInterface, RpTransfer.rpLang("CblvCrpSingleRole", 1, 4, 1, True, Me.AppLangsArr(lngCycle)), RpTransfer.rpLang("CblvCrpSingleRole", 1, 4, 2, True, Me.AppLangsArr(lngCycle))) & _
                                                             RpTransfer.rpLang("CblvCrpSingleRole", 1, 4, 3, True, Me.AppLangsArr(lngCycle)), _
                                                             False)
                    Next
                    objKeyMenuElement.setAttribute("available", "false")
                    ' No need to insert action
                End With

            End If

            ' Closes the menu
            If objKeyMenu.CloseMainMenu = False Then

                ' Report error
                mobjError.AdoptContent(objKeyMenu.RpError)
            Else
                ' Return telling this was OK
                CreateKeySelectMenu = True
            End If
        End With
    End Function

    ''' <summary>
    ''' Returns True without a menu for a document that is neither a database document nor a view,
    ''' and for one whose main form has no views. A view lists the views of its view-of main form,
    ''' and a main document lists its own views.
    ''' </summary>
    Private Function CreateViewSelectMenu(ByRef objDocDefElm As IXMLDOMElement, _
                                          ByRef objMenuDocument As DOMDocument60) As Boolean
        ' Make view select submenu for selecting view type

        Dim objViewNodes As IXMLDOMNodeList
        Dim objViewDefinElm As IXMLDOMElement
        Dim objViewsMenu As New CblvCrpMenu
        Dim objViewItemElm As IXMLDOMElement
        Dim strMenuElmLabel As String
        Dim objLangNodes As IXMLDOMNodeList
        Dim objLangVersion As IXMLDOMElement
        Dim strBelongToMnName As String

        ' Group menu stuff
        Dim objGrupMenu As New CblvCrpMenu
        Dim objSpGrMnElm As IXMLDOMNodeList
        Dim objSepGrupElm As IXMLDOMElement
        Dim objGroupElm As IXMLDOMElement
        Dim objGroupDeclaration() As String
        Dim objOtherGrps As New CblvCrpMenu
        Dim strGroupNm As String
        Dim strGRLabelPath As String
        Dim shtDepth As Short


        With RpTransfer.rpU

            ' Get name of element
            strMenuElmLabel = .GetChildNdText(objDocDefElm, "name")

            ' Get view type
            strBelongToMnName = .GetChildNdText(objDocDefElm, "view-of")

            ' Quit if role is not for creating documents
            If RpTransfer.rXdU.IsItDbDocDefElem(objDocDefElm) = False And strBelongToMnName = "" Then
                CreateViewSelectMenu = True
                Exit Function
            End If

            ' If is view quit (views have no subviews) if not check if view exists (if not quit)
            If RpTransfer.rXdU.IsItDbDocDefElem(objDocDefElm) = False And strBelongToMnName = "" Then
                ' Quit if is view
                CreateViewSelectMenu = True
                Exit Function
            Else
                ' From here strBelongToMnName names the main form whose views are listed.
                If strBelongToMnName = "" Then
                    ' Make name of root parent menu
                    strBelongToMnName = strMenuElmLabel
                End If

                ' Get list of views of the main form; this way also views in any application are taken
                objViewNodes = objDocDefElm.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & "[view-of='" & strBelongToMnName & "']")
                ' Get list of languages in document definitions
                objLangNodes = RpTransfer.rXdU.GetOwnerDocLangNdLst(strBelongToMnName, objDocDefElm)
                If objViewNodes.length = 0 Then
                    ' Quit if there are no views of the main form
                    CreateViewSelectMenu = True
                    Exit Function
                End If

            End If

            ' Create menu with just one menu form '
            objViewsMenu = New CblvCrpMenu
            With objViewsMenu
                If .SetMainMenuIn(objMenuDocument, strMenuElmLabel, "view_select", "doc-menus", strMenuElmLabel, False, Me.RoleSubFolder) = False Then

                    ' Report error
                    mobjError.AdoptContent(objViewsMenu.RpError)
                    Exit Function
                End If

                ' If there are views of the form create 
                With RpTransfer.rpU
                    ' Get first group of the form - views in other groups will go to the submenu
                    Dim strFirstGrp As String = Split(.GetChildNdText(objDocDefElm, "group"), ",")(0)
                    ' This XPath matches strFirstGrp as a whole comma-separated token. With
                    ' strFirstGrp "sales", the group values "sales", "sales,hr", "hr,sales" and
                    ' "hr,sales,it" match. The value "hr,salesx" does not, because the text after
                    ' ",sales" is not empty and ",sales," is not present.
                    Dim strInFirstGrp As String = "starts-with(group,'" & strFirstGrp & ",') or (substring-after(group, '," & strFirstGrp & "')='' and contains(group, '," & strFirstGrp & "')) or group = '" & strFirstGrp & "' or contains(group, '," & strFirstGrp & ",')"
                    ' Views sharing the first group of the form are listed directly; views in
                    ' other groups go to the view_groups submenu below.
                    objViewNodes = objDocDefElm.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & "[view-of='" & strBelongToMnName & "' and (" & strInFirstGrp & ")]")
                    For Each objViewDefinElm In objViewNodes

                        ' Make view item
                        objViewItemElm = objViewsMenu.SetSubItem(.GetChildNdText(objViewDefinElm, "name"))
                        With objViewItemElm
                            .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 1, 5, 1, True) & RpTransfer.rpU.GetChildNdText(objViewDefinElm, "label"))
                            .setAttribute("action", "selectViewType('" & RpTransfer.rpU.GetChildNdText(objViewDefinElm, "name") & "')")
                            .setAttribute("available", "true")
                            .setAttribute("icon", RpTransfer.rXdU.IconName(RpTransfer.rpU.GetChildNdText(objViewDefinElm, "icon")))
                            .setAttribute("specification", RpTransfer.rpU.GetChildNdText(objViewDefinElm, "functionality"))
                            If RpTransfer.rpU.GetChildNdText(objViewDefinElm, "label-overload") <> "" Then
                                .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 1, 7, 1, True) & RpTransfer.rpU.GetChildNdText(objViewDefinElm, "label-overload"))
                            End If
                        End With

                        ' Without language nodes, only the default labels are written.
                        If Not objLangNodes Is Nothing Then

                            ' Get appropriate version
                            For Each objLangVersion In objLangNodes
                                objViewsMenu.NextLangCode = objLangVersion.getAttribute("code")
                                objViewsMenu.LabelLang = RpTransfer.rpLang("CblvCrpSingleRole", 1, 5, 1, True, objViewsMenu.NextLangCode) & RpTransfer.rXdU.GetLangProperty(objViewDefinElm, "label", objViewsMenu.NextLangCode)
                            Next
                        End If

                    Next

                    ' Check presence of views for other groupd then the form (which lists at the end in RESULT form) menu
                    objViewNodes = objDocDefElm.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & "[view-of='" & strBelongToMnName & "' and not(" & strInFirstGrp & ")]")

                    ' Only if are here still more views create the submenu in regular menu '
                    ' View groups for other forms are not created because data are not processed (just main form is here)
                    If objViewNodes.length > 0 Then

                        ' Add here view group item
                        objOtherGrps.SetSubMenuIn(objViewsMenu, "view_groups")
                        With objOtherGrps
                            .Label = RpTransfer.rpLang("CblvCrpSingleRole", 1, 6, 1, True)
                            .Available = True
                            .Icon = "folder.png"
                        End With
                        ' Add here separator path for opening group submenu
                        With objOtherGrps.MenuElement
                            ' The view_groups item opens the separate view_groups menu of the main
                            ' form through this menu attribute and separ-path.
                            .setAttribute("menu-group", "view_groups")
                            .setAttribute("menu", strBelongToMnName)
                            .setAttribute("separ-path", strBelongToMnName & "/" & RpTransfer.rpSettings.System_Renamed.FlOutputRolesDocMenus)
                        End With


                        ' Close the menu
                        If objViewsMenu.CloseMainMenu = False Then
                            ' Report error
                            mobjError.AdoptContent(objViewsMenu.RpError)
                            Exit Function
                        End If

                        ' Add group menu for selecting of views
                        If strBelongToMnName = strMenuElmLabel Then
                            ' The separate view_groups menu is built only for a main form. For a
                            ' view, only the submenu item pointing to it is added.
                            With objGrupMenu
                                If .SetMainMenuIn(objMenuDocument, strMenuElmLabel, "view_groups", "doc-menus", strMenuElmLabel, False, Me.RoleSubFolder) = False Then

                                    ' Report error
                                    mobjError.AdoptContent(objGrupMenu.RpError)
                                    Exit Function
                                End If

                                ' Get any separator menu of any view; is better to returns HERE menu so take the first view
                                objSepGrupElm = .MenuElement

                                ' All views of the main form are placed by group here, including
                                ' those already listed directly in the view_select menu.
                                objSpGrMnElm = objDocDefElm.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & "[view-of='" & strBelongToMnName & "']")
                                For Each objViewDefinElm In objSpGrMnElm
                                    ' Only the first group listed for a view is used to place it.
                                    strGroupNm = Split(RpTransfer.rpU.GetChildNdText(objViewDefinElm, "group"), ",")(0)
                                    strGRLabelPath = RpTransfer.rXdU.GetGroupReference(objDocDefElm.selectSingleNode("/XDS/Group_Definitions//DocGroup[@name='" & strGroupNm & "']"))
                                    ' Index 0 of the split path is skipped, and each remaining
                                    ' step selects one DocGroup level below Group_Definitions.
                                    objGroupDeclaration = Split(strGRLabelPath, "/")

                                    ' Separator name
                                    strBelongToMnName = RpTransfer.rpU.GetChildNdText(objViewDefinElm, "name")

                                    ' Go through steps
                                    objGroupElm = objDocDefElm.selectSingleNode("/XDS/Group_Definitions")
                                    ' Each view restarts at the root of the group menu before
                                    ' walking its group path.
                                    objOtherGrps.MenuElement = objSepGrupElm
                                    For shtDepth = 1 To UBound(objGroupDeclaration)

                                        ' Retrieve correct DocGroup
                                        objGroupElm = objGroupElm.selectSingleNode("DocGroup[@name='" & objGroupDeclaration(shtDepth) & "']")

                                        ' Write here correct information for menu item
                                        objOtherGrps.SetLikeSubItem(objGroupDeclaration(shtDepth))
                                        objOtherGrps.Label = objGroupElm.getAttribute("label")
                                        objOtherGrps.Descr = objGroupElm.getAttribute("descr")
                                        objOtherGrps.Icon = "group.png"
                                        objOtherGrps.Available = True
                                        For Each objLangVersion In objLangNodes
                                            objOtherGrps.NextLangCode = objLangVersion.getAttribute("code")
                                            objOtherGrps.LabelLang = RpTransfer.rXdU.GetLangProperty(objGroupElm, "label", objOtherGrps.NextLangCode)
                                        Next
                                    Next

                                    ' Create view item
                                    objViewItemElm = objOtherGrps.SetSubItem(strBelongToMnName)
                                    With objViewItemElm
                                        .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 1, 7, 1, True) & RpTransfer.rpU.GetChildNdText(objViewDefinElm, "label"))
                                        .setAttribute("descr", RpTransfer.rpU.GetChildNdText(objViewDefinElm, "descr"))
                                        .setAttribute("icon", RpTransfer.rXdU.IconName(RpTransfer.rpU.GetChildNdText(objViewDefinElm, "icon")))
                                        .setAttribute("available", "true")
                                        .setAttribute("action", "selectViewType('" & strBelongToMnName & "')")
                                        .setAttribute("specification", RpTransfer.rpU.GetChildNdText(objViewDefinElm, "functionality"))
                                        If RpTransfer.rpU.GetChildNdText(objViewDefinElm, "label-overload") <> "" Then
                                            .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 1, 7, 1, True) & RpTransfer.rpU.GetChildNdText(objViewDefinElm, "label-overload"))
                                        End If
                                    End With

                                    ' Get appropriate version
                                    For Each objLangVersion In objLangNodes
                                        objOtherGrps.NextLangCode = objLangVersion.getAttribute("code")
                                        objOtherGrps.LabelLang = RpTransfer.rpLang("CblvCrpSingleRole", 1, 7, 1, True, objOtherGrps.NextLangCode) & RpTransfer.rXdU.GetLangProperty(objViewDefinElm, "label", objOtherGrps.NextLangCode)
                                    Next
                                Next

                                ' Close the menu
                                If objGrupMenu.CloseMainMenu = False Then
                                    ' Report error
                                    mobjError.AdoptContent(objGrupMenu.RpError)
                                    Exit Function
                                End If

                            End With
                        End If

                    Else

                        ' Close the menu
                        If objViewsMenu.CloseMainMenu = False Then

                            ' Report error
                            mobjError.AdoptContent(objViewsMenu.RpError)
                            Exit Function
                        End If
                    End If


                    ' Return telling this was OK
                    CreateViewSelectMenu = True
                End With
            End With
        End With
    End Function

    ''' <summary>
    ''' Lists the top areas of the document. Each area gets its own nested menu built by
    ''' MakeAreaMenuOffer, and the whole tree is returned True only if every recursive call
    ''' succeeds.
    ''' </summary>
    Private Function CreateAreaSelectMenu(ByRef objDocDefElm As IXMLDOMElement, _
                                          ByRef objMenuDocument As DOMDocument60) As Boolean
        ' Makes area-select menu

        Dim objDefLangNdLst As IXMLDOMNodeList
        Dim objDefLangElement As IXMLDOMElement
        Dim objAreaNodes As IXMLDOMNodeList
        Dim objAreaElm As IXMLDOMElement
        Dim objAraMnElm As IXMLDOMElement
        Dim objAreasMenu As New CblvCrpMenu
        Dim objTopAreaMenu As New CblvCrpMenu
        Dim strMenuElmLabel As String
        Dim strLabel As String

        With RpTransfer.rpU

            ' Get name of element
            strMenuElmLabel = .GetChildNdText(objDocDefElm, "name")

            ' Get available languages
            objDefLangNdLst = RpTransfer.rXdU.GetOwnerDocLangNdLst(objDocDefElm)


            ' Create menu with one menu form
            objAreasMenu = New CblvCrpMenu
            With objAreasMenu
                If .SetMainMenuIn(objMenuDocument, strMenuElmLabel, "areas", "doc-menus", strMenuElmLabel, False, Me.RoleSubFolder) = False Then

                    ' Report error
                    mobjError.AdoptContent(objAreasMenu.RpError)
                    Exit Function

                Else
                    ' Get list of top areas in current document
                    objAreaNodes = objDocDefElm.selectNodes("content/area")

                    For Each objAreaElm In objAreaNodes

                        ' Put every top area into menu
                        With objAreasMenu

                            objAraMnElm = .SetSubItem(objAreaElm.getAttribute("name"))

                            With objAraMnElm
                                strLabel = RpTransfer.rpU.GetAttribute(objAreaElm, "label")
                                ' Without a label, the name is shown with underscores as spaces:
                                ' "x_common" becomes "x common".
                                If strLabel = "" Then strLabel = Replace(RpTransfer.rpU.GetAttribute(objAreaElm, "name"), "_", " ")
                                .setAttribute("label", strLabel)
                                .setAttribute("available", "true")
                                .setAttribute("type", "menu")
                                .setAttribute("icon", objAreaElm.getAttribute("icon"))
                                .setAttribute("specification", strLabel)

                                For Each objDefLangElement In objDefLangNdLst
                                    objAreasMenu.NextLangCode = objDefLangElement.getAttribute("code")
                                    objAreasMenu.LabelLang = RpTransfer.rXdU.GetLangProperty(objAreaElm, "label", objAreasMenu.NextLangCode)
                                Next
                            End With

                            ' Call function for making separate menu to offer selecting particular area or to go deeper and continue with subareas; send parent label and dependency for recursion
                            If Me.MakeAreaMenuOffer(objAreaElm, objAraMnElm, RpTransfer.rpU.GetChildNdText(objDocDefElm, "label"), strLabel) = False Then Exit Function
                        End With
                    Next

                    ' Close the menu
                    If objAreasMenu.CloseMainMenu = False Then

                        ' Report error
                        mobjError.AdoptContent(objAreasMenu.RpError)
                        Exit Function
                    Else

                        ' Return telling this was OK
                        CreateAreaSelectMenu = True
                    End If
                End If
            End With
        End With
    End Function

    ''' <summary>
    ''' Recursive builder for one area item. It adds a select item, one submenu per subarea (by
    ''' recursion), and one submenu per element whose repeat starts with "user" or "depend". When
    ''' neither subareas nor such elements exist, it adds a final _no_other notice. Recursion depth
    ''' equals the area nesting depth.
    ''' </summary>
    Private Function MakeAreaMenuOffer(ByRef objAraSgmElm As IXMLDOMElement, _
                                       ByRef objAreMnuElm As IXMLDOMElement, _
                                       ByRef strGrParLblPath As String, _
                                       ByRef strParLabel As String) As Boolean
        ' Make offer what to in selected area for separate menu
        ' Parameters:   strGrParLblPath: label path of grand parent label to be used if top label of the first alternative is cutted off
        '               strParLabel: label that is here used for setAttribute("specification", ...)

        Dim objAreaNodes As IXMLDOMNodeList
        Dim objAraElm As IXMLDOMElement
        Dim objRepeatElm As IXMLDOMNodeList
        Dim objRepElm As IXMLDOMElement
        Dim objLangVersion As IXMLDOMElement
        Dim objLangNodes As IXMLDOMNodeList
        Dim objSelAraMenu As New CblvCrpMenu
        Dim objOtherAraMenu As New CblvCrpMenu
        Dim objSgMnElm As IXMLDOMElement
        Dim strLabel As String


        With RpTransfer.rpU

            ' The helper menu is pointed at the area's existing menu item, so the items below are
            ' added inside it.
            objOtherAraMenu.MenuElement = objAreMnuElm
            ' Load language nodes
            objLangNodes = RpTransfer.rXdU.GetOwnerDocLangNdLst(objAraSgmElm)


            ' OFFER 1 SELECT THIS AREA ITEM
            objSgMnElm = objOtherAraMenu.SetSubItem("_select_this")
            With objSgMnElm
                .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 1, 8, 1, True))
                ' The id is written unquoted into the script call, so it is read as a script
                ' literal.
                .setAttribute("action", "selectArea(" & objAraSgmElm.getAttribute("id") & ")")
                .setAttribute("available", "true")
                .setAttribute("icon", "obligate/select16.png")
                .setAttribute("specification", strParLabel)
                ' The grandparent path passed down never grows. With document label "Invoice" and
                ' area "Items", the path is "Invoice - Items" at every depth.
                .setAttribute("lbl-path", strGrParLblPath & " - " & strParLabel)

                ' Load language nodes
                For Each objLangVersion In objLangNodes
                    objOtherAraMenu.NextLangCode = objLangVersion.getAttribute("code")
                    objOtherAraMenu.LabelLang = RpTransfer.rpLang("CblvCrpSingleRole", 1, 8, 1, True, objOtherAraMenu.NextLangCode)
                Next
            End With


            ' OFFER 2 GO DEEPER TO SELECT SUBAREA
            objAreaNodes = objAraSgmElm.selectNodes("area")
            For Each objAraElm In objAreaNodes
                With objOtherAraMenu

                    objSgMnElm = .SetSubItem(objAraElm.getAttribute("name"))
                    With objSgMnElm
                        strLabel = RpTransfer.rpU.GetAttribute(objAraElm, "label")
                        If strLabel = "" Then strLabel = Replace(RpTransfer.rpU.GetAttribute(objAraElm, "name"), "_", " ")
                        .setAttribute("label", strLabel)
                        .setAttribute("available", "true")
                        .setAttribute("type", "menu")
                        .setAttribute("icon", RpTransfer.rXdU.IconName(objAraElm.getAttribute("icon")))
                        .setAttribute("specification", objAraElm.getAttribute("id"))

                        ' Load language nodes
                        For Each objLangVersion In objLangNodes
                            objOtherAraMenu.NextLangCode = objLangVersion.getAttribute("code")
                            objOtherAraMenu.LabelLang = RpTransfer.rXdU.GetLangProperty(objAraElm, "label", objOtherAraMenu.NextLangCode)
                        Next

                        ' Call recursion for separate menu
                        If Me.MakeAreaMenuOffer(objAraElm, objSgMnElm, strGrParLblPath, strLabel) = False Then Exit Function
                    End With

                End With
            Next

            ' OFFER 3 SELECTION TO THE OTHER IN SAME AREA
            objRepeatElm = objAraSgmElm.selectNodes("element[starts-with(@repeat, 'user') or starts-with(@repeat, 'depend')]")
            For Each objRepElm In objRepeatElm
                With objOtherAraMenu

                    objSgMnElm = .SetSubItem(objRepElm.getAttribute("name"))
                    With objSgMnElm
                        strLabel = RpTransfer.rpU.GetAttribute(objRepElm, "label")
                        If strLabel = "" Then strLabel = Replace(RpTransfer.rpU.GetAttribute(objRepElm, "name"), "_", " ")
                        .setAttribute("label", strLabel)
                        .setAttribute("available", "true")
                        .setAttribute("type", "menu")
                        .setAttribute("icon", RpTransfer.rXdU.IconName(objRepElm.getAttribute("icon")))
                        .setAttribute("specification", objRepElm.getAttribute("id"))

                        ' Load language nodes
                        For Each objLangVersion In objLangNodes
                            objOtherAraMenu.NextLangCode = objLangVersion.getAttribute("code")
                            objOtherAraMenu.LabelLang = RpTransfer.rXdU.GetLangProperty(objRepElm, "label", objOtherAraMenu.NextLangCode)
                        Next
                    End With

                    ' OFFER SELECT THIS OTHER AREA ITEM
                    objSelAraMenu.MenuElement = objSgMnElm
                    objSgMnElm = objSelAraMenu.SetSubItem("_select_this")
                    With objSgMnElm
                        .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 1, 8, 2, True))
                        .setAttribute("action", "selectArea(" & objRepElm.getAttribute("id") & ")")
                        .setAttribute("available", "true")
                        .setAttribute("icon", "obligate/select16.png")
                        .setAttribute("specification", strLabel)
                        ' Here the path uses the parent area label, not the document label: area
                        ' "Items" with element "Line" gives "Items - Line".
                        .setAttribute("lbl-path", strParLabel & " - " & strLabel)

                        ' Load language nodes
                        For Each objLangVersion In objLangNodes
                            objSelAraMenu.NextLangCode = objLangVersion.getAttribute("code")
                            objSelAraMenu.LabelLang = RpTransfer.rpLang("CblvCrpSingleRole", 1, 8, 2, True, objSelAraMenu.NextLangCode)
                        Next
                    End With
                End With
            Next

            ' OFFER 4 SINGLE AREA ENDS HERE
            If objAreaNodes.length = 0 And objRepeatElm.length = 0 Then
                ' Reached only when the area has neither subareas nor repeatable user or depend
                ' elements.
                With objOtherAraMenu

                    objSgMnElm = .SetSubItem("_no_other")
                    With objSgMnElm
                        .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 1, 9, 1, True))
                        .setAttribute("icon", "pixel.png")
                        ' Load language nodes
                        For Each objLangVersion In objLangNodes
                            objOtherAraMenu.NextLangCode = objLangVersion.getAttribute("code")
                            objOtherAraMenu.LabelLang = RpTransfer.rpLang("CblvCrpSingleRole", 1, 9, 1, True, objOtherAraMenu.NextLangCode)
                        Next
                    End With

                End With
            End If

            ' Return True
            MakeAreaMenuOffer = True

        End With
    End Function


    ''' <summary>
    ''' One submenu is built per application, made at its first mapp-to-app; later mappings to the
    ''' same application are added under it. With no mappings, a single disabled no_apps item is
    ''' added.
    ''' </summary>
    Private Function CreateMapsSelectMenu(ByRef objDocDefElm As IXMLDOMElement, _
                                          ByRef objMenuDocument As DOMDocument60) As Boolean
        ' Makes maps-select menu

        Dim objDefLangNdLst As IXMLDOMNodeList
        Dim objDefLangElement As IXMLDOMElement
        Dim objMappNodes As IXMLDOMNodeList
        Dim objTransMapp As IXMLDOMElement
        Dim objAppMappNodes As IXMLDOMNodeList
        Dim objMapElm As IXMLDOMElement
        Dim objMappMnElm As IXMLDOMElement
        Dim objMapItemElm As IXMLDOMElement
        Dim objMapsMenu As New CblvCrpMenu
        Dim objTopAreaMenu As New CblvCrpMenu
        Dim strMenuElmLabel As String
        Dim strType, strPurp, strMode, strDocum, strLabel As String

        With RpTransfer.rpU

            ' Get name of element
            strMenuElmLabel = .GetChildNdText(objDocDefElm, "name")

            ' Make menu with one menu form ' 
            objMapsMenu = New CblvCrpMenu
            With objMapsMenu
                If .SetMainMenuIn(objMenuDocument, strMenuElmLabel, "maps", "doc-menus", strMenuElmLabel, False, Me.RoleSubFolder) = False Then

                    ' Report error
                    mobjError.AdoptContent(objMapsMenu.RpError)
                    Exit Function

                Else

                    objMappNodes = objDocDefElm.selectNodes("mapp-to-app")
                    For Each objTransMapp In objMappNodes

                        ' The application name is also used in XPath predicates and in the script
                        ' call between single quotes.
                        strType = objTransMapp.getAttribute("application")

                        ' If not another map to the same app make a submenu for the app
                        If objTransMapp.selectSingleNode("preceding-sibling::mapp-to-app[@application='" & strType & "']") Is Nothing Then

                            With objMapsMenu
                                ' Hyphens are replaced in the item name only: "a-b" becomes "a_b",
                                ' while the label keeps "a-b".
                                objMappMnElm = .SetSubItem(strType.Replace("-", "_"))
                                strLabel = RpTransfer.rpU.GetAttribute(objTransMapp, "label")
                                With objMappMnElm
                                    .setAttribute("label", strType)
                                    .setAttribute("image", "application.png")
                                    .setAttribute("available", "true")
                                    .setAttribute("type", "menu")
                                End With
                            End With
                            ' Search for all maps for to this app
                            objAppMappNodes = objDocDefElm.selectNodes("mapp-to-app[@application='" & strType & "']")
                            For Each objMapElm In objAppMappNodes

                                ' Gather necessary information for apply function
                                strDocum = objMapElm.getAttribute("document")
                                strPurp = objMapElm.getAttribute("purpose")
                                strMode = objMapElm.getAttribute("mode")

                                ' Insert map menu item
                                objMapItemElm = RpTransfer.rpU.InsertElm(objMappMnElm, "sub")
                                With objMapItemElm
                                    strLabel = RpTransfer.rpU.GetAttribute(objMapElm, "label")
                                    .setAttribute("name", "pp_" & strPurp)
                                    ' Purpose "export", document "inv" and an empty label give
                                    ' "export [inv]"; a label "x" gives "export [inv] - x".
                                    .setAttribute("label", strPurp & " [" & strDocum & "]" & IIf(strLabel = "", "", " - " & strLabel))
                                    .setAttribute("action", "selectAppMap('" & strType & "', '" & strMenuElmLabel & "', '" & strPurp & "', '" & strMode & "', '" & strDocum & "')")
                                    ' Semicolons in the mode get a following space for display:
                                    ' "a;b" becomes "mode ~ a; b".
                                    .setAttribute("descr", "mode ~ " & Replace(strMode, ";", "; "))
                                    .setAttribute("image", "map.png")
                                    .setAttribute("available", "true")
                                    .setAttribute("type", "command")
                                End With
                            Next
                        End If
                    Next

                    ' Place here information if is no application maps for the document
                    If objMappNodes.length = 0 Then
                        With objMapsMenu
                            objTransMapp = .SetSubItem("no_apps")
                            With objTransMapp
                                .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 2, 4, 1, True) & strMenuElmLabel & RpTransfer.rpLang("CblvCrpSingleRole", 2, 4, 2, True))
                                .setAttribute("image", "close.png")
                                .setAttribute("available", "false")
                                .setAttribute("type", "command")
                            End With

                            ' Load language nodes
                            objDefLangNdLst = RpTransfer.rXdU.GetOwnerDocLangNdLst(objDocDefElm)
                            For Each objDefLangElement In objDefLangNdLst
                                objMapsMenu.NextLangCode = objDefLangElement.getAttribute("code")
                                objMapsMenu.LabelLang = RpTransfer.rpLang("CblvCrpSingleRole", 2, 4, 1, True, objMapsMenu.NextLangCode) & strMenuElmLabel & RpTransfer.rpLang("CblvCrpSingleRole", 2, 4, 2, True, objMapsMenu.NextLangCode)
                            Next
                        End With
                    End If

                    ' Close the menu
                    If objMapsMenu.CloseMainMenu = False Then

                        ' Report error
                        mobjError.AdoptContent(objMapsMenu.RpError)
                        Exit Function
                    Else

                        ' Return telling this was OK
                        CreateMapsSelectMenu = True
                    End If
                End If
            End With
        End With
    End Function

    ''' <summary>
    ''' Only elements under x_common/meta_data that carry name, d-type and dad-path are listed. With
    ''' none, a single disabled no_meta item is added.
    ''' </summary>
    Private Function CreateMetaDataMenu(ByRef objDocDefElement As IXMLDOMElement, _
                                        ByRef objMenuDocument As DOMDocument60) As Boolean
        ' Creates menu with meta data

        Dim objMetaDataNdLst As IXMLDOMNodeList
        Dim objMetaDataElm As IXMLDOMElement
        Dim objMTDMenuItem As IXMLDOMElement
        Dim objMetaDataMenu As CblvCrpMenu
        Dim strMenuElmName As String
        Dim lngVerCycle As Long

        With RpTransfer.rpU

            ' Get name of element
            strMenuElmName = .GetChildNdText(objDocDefElement, "name")

            ' Get available elements (now only name and data are used directly mappable)
            objMetaDataNdLst = objDocDefElement.selectNodes("content/area[@name='x_common']/area[@name='meta_data']/element[@name and @d-type and @dad-path]")

            ' Create menu
            objMetaDataMenu = New CblvCrpMenu
            With objMetaDataMenu
                If .SetMainMenuIn(objMenuDocument, strMenuElmName, "meta_data", "doc-menus", strMenuElmName, False, Me.RoleSubFolder) = False Then

                    ' Report error
                    mobjError.AdoptContent(objMetaDataMenu.RpError)
                    Exit Function
                Else
                    ' Write here items for all language versions of meta-data
                    For Each objMetaDataElm In objMetaDataNdLst

                        With objMetaDataMenu

                            objMTDMenuItem = .SetSubItem(objMetaDataElm.getAttribute("name"))

                            With objMTDMenuItem

                                .setAttribute("label", RpTransfer.rpU.GetAttribute(objMetaDataElm, "label"))
                                For lngVerCycle = 1 To UBound(AppLangsArr)
                                    Call RpTransfer.rXdU.SetLangProperty(objMTDMenuItem, AppLangsArr(lngVerCycle), "label", RpTransfer.rXdU.GetLangProperty(objMetaDataElm, "label", AppLangsArr(lngVerCycle), True))
                                Next
                                ' Only the first four characters of d-type are passed to the
                                ' action.
                                .setAttribute("action", "useMetaData('" & strMenuElmName & "', '" & objMetaDataElm.getAttribute("name") & "', '" & Left(objMetaDataElm.getAttribute("d-type"), 4) & "')")
                                .setAttribute("available", "true")
                                .setAttribute("dad-path", objMetaDataElm.getAttribute("dad-path"))
                                .setAttribute("icon", RpTransfer.rXdU.IconName(objMetaDataElm.getAttribute("icon")))
                                .setAttribute("descr", "name " & objMetaDataElm.getAttribute("name") & "; data " & objMetaDataElm.getAttribute("data"))
                            End With
                        End With

                    Next

                    ' Place here information if is no meta data (at this point this means all is empty)
                    If objMetaDataNdLst.length = 0 Then
                        With objMetaDataMenu

                            objMTDMenuItem = .SetSubItem("no_meta")
                            With objMTDMenuItem
                                .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 2, 5, 1, True))
                                For lngVerCycle = 1 To UBound(AppLangsArr)
                                    Call RpTransfer.rXdU.SetLangProperty(objMTDMenuItem, AppLangsArr(lngVerCycle), "label", RpTransfer.rpLang("CblvCrpSingleRole", 2, 5, 1, True, AppLangsArr(lngVerCycle)))
                                Next
                                .setAttribute("available", "false")
                            End With
                        End With
                    End If

                    ' Close the menu
                    If objMetaDataMenu.CloseMainMenu = False Then

                        ' Report error
                        mobjError.AdoptContent(objMetaDataMenu.RpError)
                        Exit Function
                    Else

                        ' Return telling this was OK
                        CreateMetaDataMenu = True
                    End If
                End If
            End With
        End With
    End Function

    Private Function CreateNewDescndMenu(ByRef objDocDefElm As IXMLDOMElement, _
                                         ByRef objMenuDocument As DOMDocument60) As Boolean
        ' Make new descendant menu

        Dim objDefLangNdLst As IXMLDOMNodeList
        Dim objDefLangElement As IXMLDOMElement
        Dim objPossMappSgNodes As IXMLDOMNodeList
        Dim objDadSgmElement As IXMLDOMElement
        Dim objDadLabelNode As IXMLDOMElement
        Dim objMappingMenuElement As IXMLDOMElement
        Dim objNewDescMenu As New CblvCrpMenu

        ' Group menu stuff
        Dim objOtherGrps As New CblvCrpMenu
        Dim objGroupElm As IXMLDOMElement
        Dim objGroupDeclaration() As String
        Dim strGroupNm As String

        Dim strMainFormName As String
        Dim strParentName As String
        Dim shtDepth As Short
        Dim strExistingDepLb As String
        Dim shtMaxOnePage As Short

        With RpTransfer.rpU

            ' Get name of parent elements and define possible mapped elements for the dialog
            strParentName = .GetChildNdText(objDocDefElm, "view-of")

            ' Get available languages
            objDefLangNdLst = RpTransfer.rXdU.GetOwnerDocLangNdLst(objDocDefElm)

            ' If is not data element or view then quit
            If RpTransfer.rXdU.IsItDbDocDefElem(objDocDefElm) = False And strParentName = "" Then
                CreateNewDescndMenu = True
                Exit Function
            End If

            ' For a main document the candidates are the segments sourced from the document
            ' itself; for a view they are the segments sourced from its view-of parent.
            If strParentName = "" Then strParentName = RpTransfer.rpU.GetChildNdText(objDocDefElm, "name")

            ' Get segments parent of which is this document
            objPossMappSgNodes = objDocDefElm.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef/content//*[contains(@source,':" & strParentName & ":') and (@select-node='both' or @select-node='select')]")

            ' Initialize menu form (new-descendant-select)
            strMainFormName = RpTransfer.rpU.GetChildNdText(objDocDefElm, "name")
            With objNewDescMenu
                If .SetMainMenuIn(objMenuDocument, strMainFormName, "new_desc_select", "doc-menus", strMainFormName, False, Me.RoleSubFolder) = False Then

                    ' Report error
                    mobjError.AdoptContent(.RpError)
                    Exit Function

                Else

                    ' Add here menu label
                    .Label = RpTransfer.rpU.GetChildNdText(objDocDefElm, "label")
                    .Available = True

                    ' With no candidates, only the no_descendants notice is added. The paging
                    ' loops below then find nothing to add.
                    If objPossMappSgNodes.length = 0 Then

                        ' Place the message that is no descendant
                        objMappingMenuElement = .SetSubItem("no_descendants")
                        With objMappingMenuElement
                            .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 1, 10, 1, True))

                            ' Load language nodes
                            For Each objDefLangElement In objDefLangNdLst
                                objNewDescMenu.NextLangCode = objDefLangElement.getAttribute("code")
                                objNewDescMenu.LabelLang = RpTransfer.rpLang("CblvCrpSingleRole", 1, 10, 1, True, objNewDescMenu.NextLangCode)
                            Next
                        End With
                    Else

                        ' Place the message that new possible-to-map items are listed below
                        objMappingMenuElement = .SetSubItem("info_label")
                        With objMappingMenuElement
                            .setAttribute("label", RpTransfer.rpLang("CblvCrpSingleRole", 2, 1, 1, True) & RpTransfer.rpU.GetChildNdText(objDocDefElm, "label") & RpTransfer.rpLang("CblvCrpSingleRole", 2, 1, 2, True))

                            ' Load language nodes
                            For Each objDefLangElement In objDefLangNdLst
                                ' The document label in each language is framed by the two
                                ' language texts.
                                objNewDescMenu.NextLangCode = objDefLangElement.getAttribute("code")
                                objNewDescMenu.LabelLang = RpTransfer.rpLang("CblvCrpSingleRole", 2, 1, 1, True, objNewDescMenu.NextLangCode) & RpTransfer.rXdU.GetLangProperty(objDocDefElm, "label", objNewDescMenu.NextLangCode, True) & RpTransfer.rpLang("CblvCrpSingleRole", 2, 1, 2, True, objNewDescMenu.NextLangCode)
                            Next
                        End With

                    End If

                    ' Limit number of items in menu
                    shtMaxOnePage = objPossMappSgNodes.length
                    ' At most 7 candidates are listed directly in the menu. With 12 candidates,
                    ' the first 7 appear here and the loop below runs.
                    If shtMaxOnePage > 7 Then shtMaxOnePage = 7

                    ' Go through all possible descendant forms
                    shtDepth = 0
                    For Each objDadSgmElement In objPossMappSgNodes

                        ' Get definition of the owner document
                        objDadLabelNode = RpTransfer.rXdU.GetOwnerDefNode(objDadSgmElement)

                        ' Make new menu element
                        objMappingMenuElement = .SetSubItem("d_" & RpTransfer.rpU.GetChildNdText(objDadLabelNode, "short") & "_" & RpTransfer.rpU.GetAttribute(objDadSgmElement, "select-num"))

                        With objMappingMenuElement
                            ' Area segments get an extra language text before their label; element
                            ' segments get the label alone.
                            .setAttribute("label", RpTransfer.rpU.GetChildNdText(objDadLabelNode, "label") & " (" & IIf(objDadSgmElement.nodeName = "area", RpTransfer.rpLang("CblvCrpSingleRole", 2, 2, 1, True), "") & objDadSgmElement.getAttribute("label") & ")")
                            .setAttribute("descr", RpTransfer.rpU.GetAttribute(objDadSgmElement.parentNode, "label") & "/" & objDadSgmElement.getAttribute("label"))
                            .setAttribute("available", "true")
                            ' The id is written unquoted into the script call as a number from
                            ' ConvAttrToLngLng; the document name is quoted.
                            .setAttribute("action", "newDsd('" & RpTransfer.rpU.GetChildNdText(objDadLabelNode, "name") & "', " & RpTransfer.rpU.ConvAttrToLngLng(objDadSgmElement, "id") & ")")
                            .setAttribute("icon", RpTransfer.rXdU.IconName(RpTransfer.rpU.GetChildNdText(objDadLabelNode, "icon")))
                            .setAttribute("specification", RpTransfer.rpU.GetChildNdText(objDadLabelNode, "functionality"))

                            ' Load language nodes
                            For Each objDefLangElement In objDefLangNdLst
                                objNewDescMenu.NextLangCode = objDefLangElement.getAttribute("code")
                                objNewDescMenu.LabelLang = RpTransfer.rXdU.GetLangProperty(objDadLabelNode, "label", objNewDescMenu.NextLangCode, True) & " (" & IIf(objDadSgmElement.nodeName = "area", RpTransfer.rpLang("CblvCrpSingleRole", 2, 2, 1, True, objNewDescMenu.NextLangCode), "") & RpTransfer.rXdU.GetLangProperty(objDadSgmElement, "label", objNewDescMenu.NextLangCode) & ")"
                                objNewDescMenu.DescrLang = RpTransfer.rXdU.GetLangProperty(objDadSgmElement.parentNode, "label", objNewDescMenu.NextLangCode) & "/" & RpTransfer.rXdU.GetLangProperty(objDadSgmElement, "label", objNewDescMenu.NextLangCode)
                            Next

                        End With

                        ' Increase counter
                        shtDepth += 1
                        ' shtDepth counts listed items here. It is reused below as the group-path
                        ' index once this loop has ended.
                        If shtDepth >= shtMaxOnePage Then Exit For
                    Next

                    ' Extend menu with the other elements in groups
                    If shtMaxOnePage < objPossMappSgNodes.length Then

                        ' This pass places every candidate, including the 7 already listed, under
                        ' its group path. The names use "<short>_<select-num>" without the "d_"
                        ' prefix used on the first page.
                        For Each objDadSgmElement In objPossMappSgNodes
                            objDadLabelNode = RpTransfer.rXdU.GetOwnerDefNode(objDadSgmElement)


                            ' Get group where it belongs
                            strGroupNm = Split(RpTransfer.rpU.GetChildNdText(objDadLabelNode, "group"), ",")(0)

                            ' Find the first group
                            objGroupDeclaration = Split(RpTransfer.rXdU.GetGroupReference(objDocDefElm.selectSingleNode("/XDS/Group_Definitions//DocGroup[@name='" & strGroupNm & "']")), "/")
                            objGroupElm = objDocDefElm.selectSingleNode("/XDS/Group_Definitions")
                            ' Each candidate restarts at the main menu element, and the walk below
                            ' descends one group level per step of its group path.
                            objOtherGrps.MenuElement = .MenuElement
                            For shtDepth = 1 To UBound(objGroupDeclaration)

                                ' Retrieve correct DocGroup
                                objGroupElm = objGroupElm.selectSingleNode("DocGroup[@name='" & objGroupDeclaration(shtDepth) & "']")

                                ' Write here correct information for menu item
                                objOtherGrps.SetLikeSubItem(objGroupDeclaration(shtDepth))
                                objOtherGrps.Label = objGroupElm.getAttribute("label")
                                objOtherGrps.Descr = objGroupElm.getAttribute("descr")
                                objOtherGrps.Icon = "group.png"
                                objOtherGrps.Available = True
                                For Each objDefLangElement In objDefLangNdLst
                                    objOtherGrps.NextLangCode = objDefLangElement.getAttribute("code")
                                    ' Group labels and descriptions are written for each language
                                    ' of the document.
                                    objOtherGrps.LabelLang = RpTransfer.rXdU.GetLangProperty(objGroupElm, "label", objOtherGrps.NextLangCode)
                                    objOtherGrps.DescrLang = RpTransfer.rXdU.GetLangProperty(objGroupElm, "descr", objOtherGrps.NextLangCode)
                                Next
                            Next

                            ' Make new menu item
                            objMappingMenuElement = objOtherGrps.SetSubItem(RpTransfer.rpU.GetChildNdText(objDadLabelNode, "short") & "_" & RpTransfer.rpU.GetAttribute(objDadSgmElement, "select-num"))
                            objDadLabelNode = RpTransfer.rXdU.GetOwnerDefNode(objDadSgmElement)

                            With objMappingMenuElement
                                strExistingDepLb = objDadSgmElement.getAttribute("label")
                                ' Segment labels are cut to 15 characters with "..." added.
                                ' "Delivery address line" becomes "Delivery addres...".
                                .setAttribute("label", RpTransfer.rpU.GetChildNdText(objDadLabelNode, "label") & " (" & Left(strExistingDepLb, 15) & IIf(Len(strExistingDepLb) > 15, "...", "") & ")")
                                .setAttribute("available", "true")
                                .setAttribute("action", "newDsd('" & RpTransfer.rpU.GetChildNdText(objDadLabelNode, "name") & "'," & RpTransfer.rpU.ConvAttrToLngLng(objDadSgmElement, "id") & ")")
                                .setAttribute("icon", RpTransfer.rXdU.IconName(RpTransfer.rpU.GetChildNdText(objDadLabelNode, "icon")))
                                .setAttribute("specification", RpTransfer.rpU.GetChildNdText(objDadLabelNode, "functionality"))

                                ' Load language nodes
                                For Each objDefLangElement In objDefLangNdLst
                                    objOtherGrps.NextLangCode = objDefLangElement.getAttribute("code")
                                    strExistingDepLb = RpTransfer.rXdU.GetLangProperty(objDadSgmElement, "label", objOtherGrps.NextLangCode)
                                    objOtherGrps.LabelLang = RpTransfer.rXdU.GetLangProperty(objDadLabelNode, "label", objOtherGrps.NextLangCode, True) & " (" & Left(strExistingDepLb, 15) & IIf(Len(strExistingDepLb) > 15, "...", "") & ")"
                                Next

                            End With

                        Next
                    End If

                    ' Close the menu
                    If .CloseMainMenu = False Then

                        ' Report error
                        mobjError.AdoptContent(.RpError)
                    Else

                        ' Return telling this was OK
                        CreateNewDescndMenu = True

                    End If
                End If
            End With
        End With
    End Function

    ''' <summary>
    ''' The Boolean result is not read by CreateDocListsAndTables, which checks mobjError.Number
    ''' instead, so errors must be adopted into mobjError to stop the chain.
    ''' </summary>
    Private Function CreateAppsMappsMenu() As Boolean
        ' Creates a menu with apps-maps so all mappings can be easily defined
        ' The questions is if the menu is for the role or for the document (I see for the role)

        Dim objXMLDoc As New CdatXML
        Dim objMenuForm As New CblvCrpMenu

        Dim objDocElmNodes As IXMLDOMNodeList
        Dim objDocLangNodes As IXMLDOMNodeList
        Dim objMapsMnForm As CblvCrpMenu
        Dim objMapsMnElm As CblvCrpMenu
        Dim objSbSbMenElm As IXMLDOMElement
        Dim objLangNode As IXMLDOMElement
        Dim objAppsMenu As IXMLDOMElement
        Dim objXDSDocument As IXMLDOMElement
        Dim strAppName As String
        Dim strDocName As String
        Dim objMapping As IXMLDOMElement


        ' Open existing menu form
        If objXMLDoc.Load("role-menus", RoleSubFolder) = False Then
            mobjError.AdoptContent(objXMLDoc.RpError)
            Exit Function
        End If

        ' Get step level menu part
        With objMenuForm
            ' The apps-maps menu is opened in the loaded role-menus file and is filled with one
            ' submenu per application.
            Call .SetMainMenuIn(objXMLDoc.DOM, "apps", "apps-maps")
        End With

        ' Go through all apps and get step level maps
        For Each objAppsMenu In RpTransfer.rpSettings.AppSettings.ApplicationNdList

            ' The application name is the text of its settings node.
            strAppName = objAppsMenu.text

            ' Create submenu form for application
            objMapsMnForm = New CblvCrpMenu
            Call objMapsMnForm.SetSubMenuIn(objMenuForm, strAppName)
            With objMapsMnForm
                .Label = "app: " & strAppName
                .TypeStr = "menu"
                .Image = "application.png"
                .Available = True
                ' The "[app]" placeholder in the path pattern is replaced by the application name.
                ' A pattern "x/[app]/y" with application "abc" becomes "x/abc/y".
                objMapsMnForm.MenuElement.setAttribute("separ-path", Replace(RpTransfer.rpSettings.System_Renamed.FlOutputRolesMapsMenu, "[app]", strAppName))
            End With


            ' Open empty menu
            With objMapsMnForm
                ' The same menu object is first a submenu item of apps-maps and is then re-pointed
                ' to its own role-mapps-menu form for this application's documents.
                If .SetMainMenuIn(objMenuForm.OwnerDOM, strAppName, "apps-maps", "role-mapps-menu", "", True, Me.RoleSubFolder) = False Then
                    mobjError.AdoptContent(.RpError)
                    Exit Function
                Else

                    ' Check if are documents with maps to this application
                    objDocElmNodes = Me.XDSDocument.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & "[mapp-to-app[@application='" & strAppName & "']]")

                    ' Map all possible documents
                    For Each objXDSDocument In objDocElmNodes

                        ' Menu for current document
                        objDocLangNodes = RpTransfer.rXdU.GetOwnerDocLangNdLst(objXDSDocument)
                        ' Language nodes are taken from the document being mapped.
                        strDocName = RpTransfer.rpU.GetChildNdText(objXDSDocument, "name")
                        objMapsMnElm = New CblvCrpMenu
                        ' Each document becomes a submenu of the application form, with one
                        ' command per mapping purpose below it.
                        Call objMapsMnElm.SetSubMenuIn(objMapsMnForm, strDocName)

                        With objMapsMnElm

                            ' Set details for document
                            .Label = RpTransfer.rpLang("CblvCrpSingleRole", 2, 3, 1, True) & strDocName
                            .Icon = RpTransfer.rXdU.IconName(RpTransfer.rpU.GetChildNdText(objXDSDocument, "icon"))
                            .Descr = RpTransfer.rpU.GetChildNdText(objXDSDocument, "descr")
                            .Available = True
                            .TypeStr = "menu"

                            ' Go through languages and insert labels
                            For Each objLangNode In objDocLangNodes
                                objMapsMnElm.NextLangCode = objLangNode.getAttribute("code")
                                objMapsMnElm.LabelLang = RpTransfer.rpLang("CblvCrpSingleRole", 2, 3, 1, True, objMapsMnElm.NextLangCode) & strDocName
                            Next

                            ' List all mapping-to-application details
                            objDocElmNodes = objXDSDocument.selectNodes("mapp-to-app[@application='" & strAppName & "']")

                            ' Reassigning objDocElmNodes above does not disturb the outer For
                            ' Each, which keeps the document list it started with.
                            For Each objMapping In objDocElmNodes

                                ' Name of purpose fro name
                                With objMapsMnElm
                                    objSbSbMenElm = .SetSubItem(objMapping.getAttribute("purpose"))
                                    With objSbSbMenElm
                                        .setAttribute("label", "purpose: " & objMapping.getAttribute("purpose"))
                                        .setAttribute("descr", objMapping.getAttribute("label") & " " & objMapping.getAttribute("descr"))
                                        ' The action passes the application name, document name
                                        ' and purpose between single quotes.
                                        .setAttribute("action", "selectAppMap('" & strAppName & "', '" & strDocName & "', '" & objMapping.getAttribute("purpose") & "')")
                                        .setAttribute("image", "map.png")
                                        .setAttribute("available", "true")
                                        .setAttribute("type", "command")
                                    End With
                                End With
                            Next
                        End With
                    Next

                End If

                ' Close application menu
                If .CloseMainMenu = False Then
                    mobjError.AdoptContent(.RpError)
                    Exit Function
                End If

            End With
        Next

        ' Check if the user did not intend to stop
        Application.DoEvents()
        ' The stop request is checked only once, after all applications, and the file is saved
        ' only if no stop was requested.
        If RpTransfer.rpFrmLdr.WizardStopEvent Then
            mobjError.AdoptContent(RpTransfer.bdGenerateError007)
            Exit Function
        End If

        ' Save menu XML form
        If objXMLDoc.Save() = False Then
            mobjError.AdoptContent(objXMLDoc.RpError)
        Else

            ' Return telling this was OK
            CreateAppsMappsMenu = True
        End If
    End Function

    ''' <summary>
    ''' Returns one label path per language, in the same order as AppLangsArr.
    ''' </summary>
    Public Function GetSegmentLabelWaysInDocument(ByRef objSegmentElm As IXMLDOMElement) As String()
        ' Returns string array with all language way labels to objSegmentElm
        ' Doc|>Segment>Subsegment>Element

        Dim objParentElement As IXMLDOMElement
        Dim shtCycle As Long
        ' The array has one slot per entry of AppLangsArr, index 0 included.
        Dim strPathLabels(UBound(AppLangsArr)) As String

        ' Go through languages
        For shtCycle = 0 To UBound(strPathLabels)

            ' Work with segment
            If shtCycle = 0 Then
                ' Entry 0 uses the plain label attribute and entries from 1 up use the language
                ' property for AppLangsArr at the same index. Callers pair strLblWays(i) with
                ' AppLangsArr(i) on that basis.
                strPathLabels(shtCycle) = RpTransfer.rpU.GetAttribute(objSegmentElm, "label")
            Else
                strPathLabels(shtCycle) = RpTransfer.rXdU.GetLangProperty(objSegmentElm, "label", AppLangsArr(shtCycle))
            End If

            ' Go to parent and continue while node content is reached or segment name with labels again
            objParentElement = objSegmentElm.parentNode
            ' The walk stops at content, at services, or at a node whose parent is the XDS root;
            ' that stopping node's own label is not included. The segment must therefore lie below
            ' one of these nodes. The loop reads parentNode.nodeName at each step, so climbing
            ' past the document node would have no parent to read.
            While Not (objParentElement.nodeName = "content" Or objParentElement.nodeName = "services" Or objParentElement.parentNode.nodeName = "XDS")

                ' Work with parent segments - content has no label verions of language
                If shtCycle = 0 Then
                    ' Parent labels are prepended. An element "Street" in area "Address" directly
                    ' under content gives "Address - Street".
                    strPathLabels(shtCycle) = RpTransfer.rpU.GetAttribute(objParentElement, "label") & " - " & strPathLabels(shtCycle)
                Else
                    strPathLabels(shtCycle) = RpTransfer.rXdU.GetLangProperty(objParentElement, "label", AppLangsArr(shtCycle)) & " - " & strPathLabels(shtCycle)
                End If
                objParentElement = objParentElement.parentNode
            End While

        Next

        GetSegmentLabelWaysInDocument = strPathLabels
    End Function


    ''' <summary>
    ''' Forms are made for the documents matching the update condition. Unless PagesDoNotUseOptimz
    ''' is set, documents marked the-same-in-role are skipped too. The first failing form or a stop
    ''' request ends the loop before the whole-form file is written.
    ''' </summary>
    Public Sub CreateRoleForms()
        ' General method, which sequentially calls others and make needed forms

        Dim objDocNdLst As IXMLDOMNodeList
        Dim shtCycle As Integer
        Dim objDocEncElm As CblvCrpDocEnclosure
        Dim objXMLDoc As CblvCrpDocForm
        Dim objTextDoc As New CdatTXT

        ' If not member of CRP package do nothing
        If mblnWasSet = False Then Exit Sub

        ' ================================================================================
        ' Open file XDS to reflect needed action on MAIN FORMS
        ' ================================================================================
        objDocNdLst = Me.XDSDocument.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & Me.UpdateCondition & IIf(RpTransfer.rpSettings.AppSettings.PagesDoNotUseOptimz = True, "", "[not(@the-same-in-role)]"))

        ' Go through all documents belonging in this role and create their forms
        For shtCycle = 0 To objDocNdLst.length - 1

            ' Create document enclosure here
            objDocEncElm = New CblvCrpDocEnclosure
            ' A fresh enclosure and form object are made for every document, so a failed form does
            ' not affect the next one.
            Call objDocEncElm.SetContent(objDocNdLst(shtCycle), Me.RoleFolder)

            objXMLDoc = New CblvCrpDocForm

            ' Change wizard label
            Call My.Forms.frmMain.WizardChangeLastItem(RpTransfer.rpLang("CblvCrpSingleRole", 1, 1, 1) & objDocEncElm.Label)

            Call objXMLDoc.CreateForm(objDocEncElm)
            If objXMLDoc.RpError.Number <> 0 Then
                ' Report the error and quit
                mobjError.AdoptContent(objXMLDoc.RpError)
                Exit Sub
            End If

            ' Check if the user did not intend to stop
            Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                Exit Sub
            End If
        Next

        ' The x_whole_edit text file is created after all forms, whether or not any document was
        ' selected.
        Call objTextDoc.SetAsNew("whole-form", Me.RoleSubFolder, "x_whole_edit")

        If objTextDoc.Save() = False Then
            mobjError.AdoptContent(objTextDoc.RpError)
        End If
    End Sub

    Public Sub CreateRoleIntfTems()
        ' Makes auxiliary doc interface templates with document structure for transformations data from interface reading

        Dim objTmpXML As New CdatXML
        Dim objIntfNodes As IXMLDOMNodeList
        Dim objIntfElm As IXMLDOMElement

        ' Get nodes to process
        objIntfNodes = XDSDocument.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & RpTransfer.rpSettings.ConfigVer.UpdateCondition & "/interfaces/interface")
        ' This filter uses the global update condition, not Me.UpdateCondition. Even a role
        ' updated in whole therefore gets templates only for interfaces of documents matching that
        ' condition.
        For Each objIntfElm In objIntfNodes

            ' Create document
            If objTmpXML.SetAsNew("doc-intf-src", RoleSubFolder, CStr(objIntfElm.getAttribute("name")), 0, _
                                  RpTransfer.rXdU.GetOwnerDefName(objIntfElm)) = False Then
                ' One CdatXML object is reused; SetAsNew starts a fresh file named after each
                ' interface and its owner document.
                GoTo ReportError
            Else

                ' Add special templates
                If Me.AddIntfTmpChild(objIntfElm, CType(objTmpXML.SelectSingleNode("//document-set"), IXMLDOMElement), "") = False Then Exit Sub

                ' Save file if no error happens
                If objTmpXML.Save = False Then GoTo ReportError
            End If
        Next

        Exit Sub

' Only SetAsNew and Save failures reach here. A False from AddIntfTmpChild leaves the sub without
' adopting an error.
ReportError:
        mobjError.AdoptContent(objTmpXML.RpError)

    End Sub

    Private Function AddIntfTmpChild(ByRef objDocIntfElm As IXMLDOMElement, _
                                     ByRef objParTempElm As IXMLDOMElement, _
                                     Optional ByRef strDocNm As String = "", _
                                     Optional ByVal strParTmpMatch As String = "") As Boolean
        ' Recursive function to add child elements from th interface as templates

        Dim strDataRefPath As String
        Dim strNewMatchPath As String
        Dim blnIsIntoRepeatableSegment As Boolean
        Dim objXDSDefNode As IXMLDOMElement
        Dim strStepValue As String
        Dim objNewTempElm As IXMLDOMElement
        Dim objChildNodeList As IXMLDOMNodeList
        Dim objChildIntfElm  As IXMLDOMElement
        Dim objXSLTempElm As IXMLDOMElement
        Dim blnItIsSet As Boolean

        ' The top call passes an empty document name. The name is then read from the grandparent
        ' of the interface element, and the first template matches "/document-set/<name>" under
        ' the "/document-set" root.
        If strDocNm = "" Then
            strDocNm = RpTransfer.rpU.GetChildNdText(objDocIntfElm.parentNode.parentNode, "name")
            strStepValue = RpTransfer.rpU.GetAttribute(objDocIntfElm, "name")
            strNewMatchPath = "/document-set/" & strDocNm
            strParTmpMatch = "/document-set"
        Else
            ' Nested calls keep blnItIsSet True, so only the top element gets dkey and dtype.
            blnItIsSet = True
            ' Make template just for mother element (even if is here is much of them) so documents stanalone works
            strNewMatchPath = "/document-set/" & strDocNm & RpTransfer.rXdU.ConvertXDSPathToReference(objDocIntfElm.getAttribute("take-from-way"))
        End If

        ' Provide correct template name and to-data reference
        strDataRefPath = RpTransfer.rpU.MakeRelPathFromAToB(strParTmpMatch, strNewMatchPath)

        ' Provide element object and prepare template for children if is repeatable
        objXDSDefNode = objDocIntfElm.selectSingleNode(RpTransfer.rXdU.XdsFinalDocRef & "[name='" & strDocNm & "']/content" & objDocIntfElm.getAttribute("take-from-way"))
        ' objXDSDefNode is the definition node at take-from-way inside the named document's
        ' content. Its repeatability decides above whether a template is made, and its select-node
        ' value decides which keys are written.
        blnIsIntoRepeatableSegment = RpTransfer.rXdU.IsSegmentRepeatable(objXDSDefNode)

        ' Get select-node value
        strStepValue = RpTransfer.rpU.GetAttribute(objXDSDefNode, "select-node")

        ' A new template is made for the top interface element and for every repeatable segment.
        ' Other elements are written into the enclosing template and keep a data path relative to
        ' that template's match.
        If blnIsIntoRepeatableSegment = True Or blnItIsSet = False Then

            ' Create template element
            If strDataRefPath = "" Then Exit Function
            ' This is reached only with a non-empty relative path. An empty strDataRefPath leaves
            ' the function before this point and returns False, which ends the whole interface in
            ' CreateRoleIntfTems.
            With RpTransfer.rpU
                ' Insert apply templates
                objXSLTempElm = .InsertElm(objParTempElm, "xsl:apply-templates")
                objXSLTempElm.setAttribute("select", strDataRefPath)

                ' Insert new template marker
                objNewTempElm = .InsertElm(objParTempElm.ownerDocument.documentElement, "xsl:template")
                objNewTempElm.setAttribute("match", strNewMatchPath)

                ' Reset strParTmpMatch for child contents
                strParTmpMatch = strNewMatchPath
                ' Inside the new template the context node is the matched data node itself, so
                ' children refer to it as ".". strParTmpMatch is ByVal, so the reset above affects
                ' only this call and its recursive children.
                strDataRefPath = "."
            End With
        Else

            ' Continue with children of element (not making template)
            objNewTempElm = objParTempElm

        End If

        ' Now insert element
        With objNewTempElm
            ' The element is named after the interface element's name attribute and inserted in
            ' the current template.
            objXSLTempElm = RpTransfer.rpU.InsertElm(objNewTempElm, objDocIntfElm.getAttribute("name"))

            ' Look on keys to have in case of need or for key select
            If strDataRefPath <> "" Then
                If blnIsIntoRepeatableSegment Then
                    ' The braces form an XSLT attribute value template, so the skey of the current
                    ' data node is copied at transform time.
                    objXSLTempElm.setAttribute("skey", "{@skey}")

                    ' Insert sequence if <xsl:if test="@deleted='[datum]'">
                    RpTransfer.rpU.InsertXSLValueOf(RpTransfer.rpU.InsertXSLAttribute(RpTransfer.rpU.InsertXSLIf(objXSLTempElm, "@deleted"), "deleted"), "@deleted")
                End If
                ' fdk is written for select and both, and fsk for specify and both, so a "both"
                ' node gets both keys. With strDataRefPath "." the value is "{./@fdk}".
                If strStepValue = "select" Or strStepValue = "both" Then objXSLTempElm.setAttribute("fdk", "{" & strDataRefPath & "/@fdk}")
                If strStepValue = "specify" Or strStepValue = "both" Then objXSLTempElm.setAttribute("fsk", "{" & strDataRefPath & "/@fsk}")
            End If

            If blnItIsSet = False Then
                objXSLTempElm.setAttribute("dkey", "{@dkey}")
                objXSLTempElm.setAttribute("dtype", strDocNm)
            End If

        End With

        ' If children are elements then
        If objDocIntfElm.nodeName <> "element" Then

            ' For areas go deeper into children elements
            objChildNodeList = objDocIntfElm.selectNodes("./*[name()='element' or name()='area']")
            ' Only areas and the interface root recurse. An element is a leaf that receives a
            ' value-of, and also a manual flag when its source starts with "count".
            For Each objChildIntfElm In objChildNodeList

                ' Call itself as recursion
                If AddIntfTmpChild(objChildIntfElm, objXSLTempElm, strDocNm, strParTmpMatch) = False Then Exit Function
            Next
        ElseIf strDataRefPath <> "" Then

            ' Mark counted values as manual
            If Left(RpTransfer.rpU.GetAttribute(objXDSDefNode, "source"), 5) = "count" Then objXSLTempElm.setAttribute("manual", "{" & strDataRefPath & "/@manual}")

            ' Insert the value of the data
            RpTransfer.rpU.InsertXSLValueOf(objXSLTempElm, strDataRefPath)

        End If

        ' Tell that was OK
        AddIntfTmpChild = True

    End Function

    ''' <summary>
    ''' Writes role-doc-list from every final document of the role, without the update condition.
    ''' Documents whose tool restriction starts with "(x)" are left out unless their group is
    ''' system. A stop request leaves the file unsaved.
    ''' </summary>
    Private Sub CreateDocumentList()
        ' Creates an xml list wit all used documents and some additional attributes in every role
        ' This list will be used for creation of .aspx files for every document and transformation xsl's for every document in any application

        Dim objDocNdLst As IXMLDOMNodeList
        Dim objRoleXMLDoc As New CdatXML
        Dim shtDocCycle As Integer
        Dim shtCycle As Integer
        Dim objDocEncElm As CblvCrpDocEnclosure
        Dim objDocElm As IXMLDOMElement
        Dim objActElm As IXMLDOMElement = Nothing
        Dim objActnEnc As CblvCrpSingleAction
        Dim strToolRest As String
        Dim objDocNode As IXMLDOMElement

        '-----------------
        ' OPEN ROLE FILES
        '-----------------
        objDocNdLst = Me.XDSDocument.selectNodes(RpTransfer.rXdU.XdsFinalDocRef)

        '--------------------------------
        '  OPEN THE FILE TO ALL DOCUMENTS
        '--------------------------------
        Call objRoleXMLDoc.SetAsNew("role-doc-list", Me.RoleSubFolder)
        Call objRoleXMLDoc.InsertDocumentElement("document-list")

        ' ================================================================================
        ' GO THRU ALL FORM DOCUMENTS IN ROLE AND CREATE FILES
        ' ================================================================================
        For shtDocCycle = 0 To objDocNdLst.length - 1

            ' Create document enclosure here
            objDocEncElm = New CblvCrpDocEnclosure
            ' Each document gets a fresh enclosure set to the role folder, so data from the
            ' previous document does not carry over.
            Call objDocEncElm.SetContent(objDocNdLst(shtDocCycle), Me.RoleFolder)

            ' Create form only if the action is not blocked because of toll restriction
            strToolRest = objDocEncElm.GetToolRestrict(Me)
            ' For example, a restriction starting "(x)" drops the document, but a system-group
            ' document is listed even then.
            If Left(strToolRest, 3) <> "(x)" Or objDocEncElm.Groups = "system" Then

                ' Create document element
                objDocElm = objRoleXMLDoc.CreateElement("document")
                With objDocElm
                    .setAttribute("type", "document")
                    .setAttribute("label", objDocEncElm.Label)
                    .setAttribute("name", objDocEncElm.Name)
                    .setAttribute("short", objDocEncElm.Short_Renamed)
                    .setAttribute("xds-id", objDocEncElm.Id)
                    .setAttribute("table", objDocEncElm.Table)
                    .setAttribute("tool-restrict", strToolRest)
                    .setAttribute("descr", objDocEncElm.Descr)
                    ' Icon and color are copied from the enclosure as they are.
                    .setAttribute("icon", objDocEncElm.Icon)
                    .setAttribute("color", objDocEncElm.Color)
                    .setAttribute("pseudo", objDocEncElm.Pseudo)
                    ' NEW VERSION PARAMETERS
                    .setAttribute("view-of", objDocEncElm.ViewOf)
                    .setAttribute("bin-dad-path", objDocEncElm.BinDadPath)
                    .setAttribute("arch-dad-path", objDocEncElm.ArchDadPath)
                    .setAttribute("vwtp-dad-path", objDocEncElm.VwTpDadPath)
                    .setAttribute("prcsid-dad-path", objDocEncElm.ProcsIdDadPath)
                    ' Users register finder paths
                    Select Case objDocEncElm.Name
                        ' Only these three documents carry an xref-dad-path, each taken from a
                        ' different enclosure property.
                        Case "x_item_user", "x_item_shared"
                            .setAttribute("xref-dad-path", objDocEncElm.XrefDadPath)

                        Case "x_file_upload"
                            .setAttribute("xref-dad-path", objDocEncElm.XrefDadPathFU)
                    End Select
                    Call RpTransfer.rpU.SetFullAttribute(objDocElm, "open-lock", objDocEncElm.OpenLock, False, False)
                    Call RpTransfer.rpU.SetFullAttribute(objDocElm, "ext-purposes", objDocEncElm.ExtAppPurposeList, False, False)
                    If objDocEncElm.UsersRegister Then
                        .setAttribute("users-register", "true")
                        .setAttribute("user-name-ref", objDocEncElm.UserDisplNameField)
                        .setAttribute("user-login-ref", objDocEncElm.UserLoginIDField)
                        .setAttribute("user-email-ref", objDocEncElm.UserEmailField)
                        .setAttribute("user-lang-ref", objDocEncElm.UserLangField)
                    End If
                End With

                ' Cycle through all subordinate acts
                For shtCycle = 0 To objDocEncElm.Actions.Length - 1

                    ' Actions are nested under the document element in the order the enclosure
                    ' lists them.
                    objActElm = objRoleXMLDoc.CreateElement("action")

                    ' Load file baseobjActElm info
                    objActnEnc = objDocEncElm.Actions.Item(shtCycle)
                    With objActElm
                        .setAttribute("file-name", objActnEnc.FileName)
                        ' The action's file name and label are copied as they are.
                        .setAttribute("label", objActnEnc.Label)

                        objDocElm.appendChild(objActElm)
                    End With
                Next

                '--------------------------
                ' ADD DOCUMENT ELEMENT NOD    
                '--------------------------
                objDocNode = CType(objRoleXMLDoc.DocumentElement.appendChild(objDocElm), IXMLDOMElement)

            End If

            ' Check if the user did not intend to stop
            Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                Exit Sub
            End If

        Next

        ' Save the file
        If Not objRoleXMLDoc.Save Then

            ' Report error and quit
            mobjError.AdoptContent(objRoleXMLDoc.RpError)

        Else
        End If

    End Sub

    ''' <summary>
    ''' Writes role-intf-list from every interface of the role, without the update condition. A stop
    ''' request leaves the file unsaved.
    ''' </summary>
    Private Sub CreateInterfaceList()
        ' Creates an xml list wit all interfaces and some additional attributes in every role
        ' This list will be used for creation of .aspx files for every interface

        Dim objInterfNdLst As IXMLDOMNodeList
        Dim objRoleXMLDoc As New CdatXML
        Dim objIntfElm As IXMLDOMElement
        Dim objElmBuff As IXMLDOMElement
        Dim objActElm As IXMLDOMElement
        Dim objActions As IXMLDOMNodeList
        Dim objIntfNode As IXMLDOMElement

        '-----------------
        ' OPEN ROLE FILES
        '-----------------
        objInterfNdLst = XDSDocument.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef")

        '--------------------------------
        '  OPEN THE FILE TO ALL DOCUMENTS
        '--------------------------------
        Call objRoleXMLDoc.SetAsNew("role-intf-list", Me.RoleSubFolder)
        Call objRoleXMLDoc.InsertDocumentElement("interface-list")

        ' ================================================================================
        ' GO THRU ALL FORM DOCUMENTS IN ROLE AND CREATE FILES
        ' ================================================================================
        For Each objIntfElm In objInterfNdLst

            ' Create interface element
            objIntfNode = objRoleXMLDoc.CreateElement("interface")
            objIntfNode.setAttribute("type", "interface")
            With RpTransfer.rpU
                objIntfNode.setAttribute("label", .GetChildNdText(objIntfElm, "label"))
                objIntfNode.setAttribute("name", .GetChildNdText(objIntfElm, "name"))
                objIntfNode.setAttribute("short", .GetChildNdText(objIntfElm, "short"))
                objIntfNode.setAttribute("descr", .GetChildNdText(objIntfElm, "descr"))
                objIntfNode.setAttribute("icon", RpTransfer.rXdU.IconName(.GetChildNdText(objIntfElm, "icon")))
                objIntfNode.setAttribute("docs", .GetChildNdText(objIntfElm, "docs"))
                objIntfNode.setAttribute("dad-paths", .GetChildNdText(objIntfElm, "dad-paths"))
                ' These paths come from fixed elements in the x_common area of the interface
                ' content.
                objIntfNode.setAttribute("bin-dad-path", .GetChildNdText(objIntfElm, "./content/area[@name='x_common']/element[@name='deleted']/@dad-path"))
                objIntfNode.setAttribute("arch-dad-path", .GetChildNdText(objIntfElm, "./content/area[@name='x_common']/element[@name='archival']/@dad-path"))
                objIntfNode.setAttribute("vwtp-dad-path", .GetChildNdText(objIntfElm, "./content/area[@name='x_common']/element[@name='view_type']/@dad-path"))
                objIntfNode.setAttribute("prcsid-dad-path", .GetChildNdText(objIntfElm, "./content/area[@name='x_common']/element[@name='to_process_nd']/@dad-path"))
            End With
            ' Only the presence of updating is copied, as an empty attribute; its value is not.
            If objIntfElm.getAttributeNode("updating") Is Nothing = False Then
                objIntfNode.setAttribute("updating", "")
            End If

            ' Cycle through all subordinate acts
            objActions = objIntfElm.selectNodes("cba/action")
            For Each objActElm In objActions

                objElmBuff = objRoleXMLDoc.CreateElement("action")
                objElmBuff.setAttribute("name", objActElm.getAttribute("name"))
                ' The action label is read through GetElementAttribute.
                objElmBuff.setAttribute("label", Me.GetElementAttribute(objActElm, "label"))
                objIntfNode.appendChild(objElmBuff)
            Next

            ' Add document element node
            objRoleXMLDoc.DocumentElement.appendChild(objIntfNode)

            ' Check if the user did not intend to stop
            Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                Exit Sub
            End If

        Next

        ' Save the file
        If Not objRoleXMLDoc.Save Then

            ' Report error and quit
            mobjError.AdoptContent(objRoleXMLDoc.RpError)

        Else
        End If

    End Sub

    Private Function GetElementAttribute(ByRef objElement As IXMLDOMElement, _
                                         ByRef strAttrName As Object) As String

        ' Check if attribute exists; if not return empty string
        If objElement.getAttributeNode(strAttrName) Is Nothing Then
            GetElementAttribute = ""
        Else
            GetElementAttribute = objElement.getAttribute(strAttrName)
        End If
    End Function

    ''' <summary>
    ''' The structure and the role-menus file are saved only when no stop was requested. The
    ''' structure is saved first, and the menus only if that save succeeded.
    ''' </summary>
    Private Sub CreateDocsInGroups()
        ' Creates a list of roles in groups in menu form

        Dim objXDSDoc As New CdatXML
        Dim objRelatnDoc As New CdatXML
        Dim objMenuForm As New CblvCrpMenu

        '------------------------------------------
        ' Create base XDS file from main XDS file
        '------------------------------------------
        Call objXDSDoc.SetAsNew("role-doc-in-grs", Me.RoleSubFolder)
        Call objXDSDoc.InsertDocumentElement("structure")

        ' Open existing menu form
        If objRelatnDoc.Load("role-menus", Me.RoleSubFolder) = False Then
            mobjError.AdoptContent(objRelatnDoc.RpError)
            Exit Sub
        Else
            With objMenuForm
                ' The d_in_g menu of documents in groups is opened in the loaded role-menus file
                ' and filled by the recursive builder below.
                Call .SetMainMenuIn(objRelatnDoc.DOM, "d_in_g", "documents")
            End With
        End If

        '-------------------
        ' Copy number stuff
        '-------------------
        Call CreateDocsInGroupsByGr(CType(XDSDocument.selectSingleNode("/XDS/Group_Definitions"), IXMLDOMElement), _
                                    CType(objXDSDoc.SelectSingleNode("/structure"), IXMLDOMElement), _
                                    objMenuForm)

        ' Check if the user did not intend to stop
        Application.DoEvents()
        ' The structure and menus are written only if no stop was requested during the recursive
        ' build.
        If RpTransfer.rpFrmLdr.WizardStopEvent Then
            mobjError.AdoptContent(RpTransfer.bdGenerateError007)
            Exit Sub
        Else

            '------------------------------------
            ' Save actualized XDS dimension file
            '------------------------------------

            If Not objXDSDoc.Save Then
                ' Report error and quit
                mobjError.AdoptContent(objXDSDoc.RpError)
            ElseIf Not objRelatnDoc.Save Then
                ' Report error and quit
                mobjError.AdoptContent(objRelatnDoc.RpError)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The result is True when this group or any group below it holds a document. The caller uses
    ''' it to keep or drop the group. Level-one groups under d_in_g get their own role-menu-gr form,
    ''' and deeper groups become submenus of their parent.
    ''' </summary>
    Private Function CreateDocsInGroupsByGr(ByRef objXDSGroupElement As IXMLDOMElement, _
                                            ByRef objResultGroupElement As IXMLDOMElement, _
                                            ByRef objParentMenu As CblvCrpMenu) As Boolean
        ' Copy number items from C_GROUP_DEFINITION_GROUP.XML to .XDS file
        ' and restructure documents under the groups

        Dim objNumDocElement As IXMLDOMElement = Nothing
        Dim objNodeOneSub As IXMLDOMElement
        Dim strPath As String
        Dim objOneDoc As IXMLDOMNodeList
        Dim objImplDocEnc As IXMLDOMElement
        Dim objGrupMenuElm As New CblvCrpMenu
        Dim objSgMnElm As IXMLDOMElement
        Dim blnAppendFinder As Boolean
        Dim blnDocsInGrs As Boolean


        ' Get name of the menu and initiate the main form-menu
        If objXDSGroupElement.nodeName = "Group_Definitions" Then
            'This is main menu group or firstlevel menu group
            strPath = "d_in_g"
            ' Create the main form
            With objGrupMenuElm
                Call .SetMainMenuIn(objParentMenu.OwnerDOM, "d_in_g", "documents")
            End With

            ' Mark as main menu
            blnAppendFinder = True

        Else

            ' This is one of lower level menus
            strPath = objXDSGroupElement.getAttribute("name")

            ' Create an element for submenu
            If objParentMenu.Name = "d_in_g" Then
                ' Create document form menu
                Call objGrupMenuElm.SetMainMenuIn(objParentMenu.OwnerDOM, strPath, "documents", "role-menu-gr", "", True, Me.RoleSubFolder)
            Else
                ' This is group element generated as submenu in go-in
                Call objGrupMenuElm.SetSubMenuIn(objParentMenu, strPath)
            End If

            ' Mark as not main menu
            blnAppendFinder = False
        End If

        '------------------------
        ' INSERT ALL UNDER GROUP
        '------------------------
        For Each objNumDocElement In objXDSGroupElement.selectNodes("DocGroup")

            ' Create element
            objNodeOneSub = CType(objResultGroupElement.appendChild(objResultGroupElement.ownerDocument.createElement("item")), IXMLDOMElement)
            ' Groups and documents are written under the result element in the order they are
            ' found, groups first.
            With objNodeOneSub
                .setAttribute("type", "group")
                .setAttribute("name", objNumDocElement.getAttribute("name"))
                .setAttribute("label", objNumDocElement.getAttribute("label"))
                .setAttribute("descr", objNumDocElement.getAttribute("descr"))
                .setAttribute("icon", "group.png")
            End With

            With objGrupMenuElm
                objSgMnElm = .SetSubItem(objNumDocElement.getAttribute("name"))
                With objSgMnElm
                    .setAttribute("label", objNumDocElement.getAttribute("label"))
                    .setAttribute("type", "menu")
                    ' Only top-level items get menu and separ-path, which point to the separate
                    ' group menu file.
                    If blnAppendFinder Then
                        .setAttribute("menu", objNumDocElement.getAttribute("name"))
                    End If
                    .setAttribute("descr", objNumDocElement.getAttribute("descr"))
                    .setAttribute("icon", "group.png")
                    .setAttribute("available", "true")
                    If blnAppendFinder Then
                        ' This file name, prefix + group name + "." + suffix, must match the name
                        ' used by the buttons in CreateNewDocSelect.
                        .setAttribute("separ-path", RpTransfer.rpSettings.System_Renamed.FlOutputRolesMnGrPrefix + objNumDocElement.getAttribute("name") + "." + RpTransfer.rpSettings.System_Renamed.FlOutputRolesMnGrSuffix)
                    End If
                End With
            End With

            ' Create documents in this level
            If CreateDocsInGroupsByGr(objNumDocElement, objNodeOneSub, objGrupMenuElm) Then blnDocsInGrs = True

            ' Check if the user did not intend to stop
            Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                Exit Function
            End If

        Next

        '-----------------------------------------------------
        ' IF ON THE TOP LEVEL ADD FINDER FOR DOCUMENTS IN ROLE
        '-----------------------------------------------------
        If blnAppendFinder Then

            ' Find group in which is the document located
            With objParentMenu
                ' The finder item is added only on the top call, after all groups.
                objSgMnElm = .SetSubItem("_finder")
                objSgMnElm.setAttribute("available", "true")
                objSgMnElm.setAttribute("type", "finder")
            End With
        End If

        '------------------------------
        ' INSERT DOCUMENTS UNDER GROUP
        '------------------------------
        objOneDoc = objXDSGroupElement.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & "[contains(concat(',', group, ','), '," & strPath & ",')]")
        ' Documents are matched to the group by the group path name in their group text.
        For Each objImplDocEnc In objOneDoc

            ' Mark that some document was here
            blnDocsInGrs = True

            ' Create element
            objNodeOneSub = CType(objResultGroupElement.appendChild(objResultGroupElement.ownerDocument.createElement("item")), IXMLDOMElement)
            With objNodeOneSub
                .setAttribute("type", "document")
                .setAttribute("name", RpTransfer.rpU.GetChildNdText(objImplDocEnc, "name"))
                .setAttribute("label", RpTransfer.rpU.GetChildNdText(objImplDocEnc, "label"))
                .setAttribute("descr", RpTransfer.rpU.GetChildNdText(objImplDocEnc, "descr"))
                .setAttribute("icon", RpTransfer.rXdU.IconName(RpTransfer.rpU.GetChildNdText(objImplDocEnc, "icon")))
            End With

            ' Add to menu
            With objGrupMenuElm
                ' Document items take their name, label and description from the structure item
                ' just written.
                objSgMnElm = .SetSubItem(objNodeOneSub.getAttribute("name"))
                With objSgMnElm
                    .setAttribute("label", objNodeOneSub.getAttribute("label"))
                    If blnAppendFinder Then
                        .setAttribute("menu", objNodeOneSub.getAttribute("name"))
                    End If
                    .setAttribute("descr", objNodeOneSub.getAttribute("descr"))
                    .setAttribute("icon", RpTransfer.rXdU.IconName(objNodeOneSub.getAttribute("icon")))
                    .setAttribute("available", "true")
                    .setAttribute("action", "selectDocument('" + objNodeOneSub.getAttribute("name") + "','" + RpTransfer.rpU.GetChildNdText(objImplDocEnc, "short") + "')")
                    .setAttribute("dad-path", RpTransfer.rpU.GetAttribute(objImplDocEnc, "pdk-dad-path"))
                    If blnAppendFinder Then
                        .setAttribute("separ-path", RpTransfer.rpSettings.System_Renamed.FlOutputRolesMnGrPrefix + strPath + "." + RpTransfer.rpSettings.System_Renamed.FlOutputRolesMnGrSuffix)
                    End If
                End With
            End With

            ' Check if the user did not intend to stop
            Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                Exit Function
            End If
        Next

        ' A menu with no items is left unclosed, and its group is dropped from both the structure
        ' and the XDS document.
        If blnDocsInGrs Then
            'close menu only if has any items
            objGrupMenuElm.CloseMainMenu()
            CreateDocsInGroupsByGr = True
        Else
            'delete documents definition
            objResultGroupElement.parentNode.removeChild(objResultGroupElement)
            ' Removing the DocGroup also changes the role's XDS document held in memory, not just
            ' the result tree. CreateNewDocSelect runs later in the same chain and transforms that
            ' same document, so its group buttons list only groups that kept at least one
            ' document. On the top call with nothing kept, this removes the structure root and
            ' Group_Definitions itself.
            objXDSGroupElement.parentNode.removeChild(objXDSGroupElement)
            CreateDocsInGroupsByGr = False
        End If

    End Function

    Private Sub CreateNewDocSelect()
        ' Make new document/interface select menu list

        ' Initialize XSLT transformation
        Dim objXSL As New DOMDocument60
        Dim objTextDoc As New CdatTXT

        '-------------------------------------
        ' CREATE STRUCTURE FOR NEW SELECT MENU
        '-------------------------------------
        Call objTextDoc.SetAsNew("new-select", Me.RoleSubFolder)

        ' Add initial part
        Call objTextDoc.AfterText("<SPAN id=spaceForDcList>", _
                                  "<SELECT id=""sl_documentList"" size=""15"" " & _
                                  "style=""MARGIN-LEFT: 10px; WIDTH: 286px; BACKGROUND-COLOR: oldlace"" " & _
                                  "tabIndex=""0"">" & _
                                  "<OPTION value="""">načítám seznam dokumentů ...</OPTION></SELECT>")

        ' Load XSLT script
        Call objXSL.loadXML("<?xml version=""1.0"" encoding=""utf-8""?>" & _
                            "<xsl:stylesheet version=""1.0"" xmlns:xsl=""" & RpTransfer.rpData.NsXslt & """>" & _
                            "<xsl:template match=""/"">" & _
                            "<DIV style=""padding-left: 20px"">" & _
                            "<xsl:apply-templates select=""/XDS/Group_Definitions/DocGroup""/>" & _
                            "</DIV>" & _
                            "</xsl:template>" & _
                            "<xsl:template match=""/XDS/Group_Definitions/DocGroup"">" & _
                            "<BUTTON class=""pagebutton"" style=""width: 250px; text-align: right""  " & _
                            "onmouseover=""onPgMnOver(this)"" onmouseout=""onPgMnOut(this)""" & _
                            " onclick=""pumenus.createMenu('{@name}','documents',1,'" & RpTransfer.rpSettings.System_Renamed.FlOutputRolesMnGrPrefix & "{@name}." & RpTransfer.rpSettings.System_Renamed.FlOutputRolesMnGrSuffix & "')"">" & _
                            "<xsl:value-of select=""@label""/> " & _
                            "</BUTTON><BR/>" & _
                            "</xsl:template>" & _
                            "</xsl:stylesheet>")

        ' Transform using menus
        Call objTextDoc.AfterText("<SPAN id=spaceForGrMenus>", RpTransfer.TransformDom(XDSDocument, objXSL))

        ' Save the document
        If objTextDoc.Save = False Then

            ' Report the error and quit
            mobjError.AdoptContent(objTextDoc.RpError)

        Else
            ' The stop request is checked only after a successful save, so a stop leaves the
            ' new-select file already written.
            objTextDoc = Nothing

            ' Check if the user did not intend to stop
            Application.DoEvents()
            If RpTransfer.rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(RpTransfer.bdGenerateError007)
            Else
            End If
        End If
    End Sub

    ''' <summary>
    ''' First the mapping templates are made, then two passes over the same documents: all document
    ''' templates first, then all source transformation templates. One enclosure object is reused
    ''' and re-filled by SetContent on each pass.
    ''' </summary>
    Public Sub CreateDocumentTemplates()
        ' Creates doc templates for CRUDS system
        Dim objDocNdLst As IXMLDOMNodeList
        Dim objDocElement As IXMLDOMElement
        Dim objDocEncElm As New CblvCrpDocEnclosure
        Dim objAppMapps As New CblvCrpApplicMapps

        '--------------------------------------------------------------------
        ' Create master document in ToPrepare DB and append XML file to them
        '--------------------------------------------------------------------

        ' If no mappings quit
        If objAppMapps.CreateMappingTemps(Me) = False Then
            ' Report error and quit
            mobjError.AdoptContent(objAppMapps.RpError)
            Exit Sub
        End If

        ' ================================================================================
        ' Open file XDS to reflect needed action on MAIN FORMS
        ' ================================================================================
        objDocNdLst = Me.XDSDocument.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & Me.UpdateCondition & IIf(RpTransfer.rpSettings.AppSettings.PagesDoNotUseOptimz = True, "", "[not(@the-same-in-role)]"))

        ' Go thru all items
        For Each objDocElement In objDocNdLst

            ' Charge wizard label of
            Call My.Forms.frmMain.WizardChangeLastItem(RpTransfer.rpLang("CblvCrpSingleRole", 1, 2, 1) & RpTransfer.rpU.GetChildNdText(objDocElement, "label"))

            ' Set document into the enclosure
            Call objDocEncElm.SetContent(objDocElement, Me.RoleFolder)

            ' Make templates and add them to the master DB
            Call objDocEncElm.CreateDocTemplates(Me.RoleFolder, CType(IIf(Me.Id = 1, True, False), Boolean))

            ' In the CreateDocTemplates call above, Id is a string compared with the number 1.
            ' Under Option Strict Off the string is converted to a number, so Id "1" and Id "001"
            ' both pass True.
            If objDocEncElm.RpError.Number <> 0 Then
                mobjError.AdoptContent(objDocEncElm.RpError)
                Exit Sub

            Else

                ' Check if the user did not intend to stop
                Application.DoEvents()
                If RpTransfer.rpFrmLdr.WizardStopEvent Then
                    mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                    Exit Sub
                End If
            End If
        Next

        ' ================================================================================
        ' GO THRU ALL FORM DOCUMENTS IN ROLE, IF THE TEMPLATE DOES NOT EXIST MAKE ONE
        ' ================================================================================
        For Each objDocElement In objDocNdLst

            ' Charge wizard label of
            Call My.Forms.frmMain.WizardChangeLastItem(RpTransfer.rpLang("CblvCrpSingleRole", 1, 3, 1) & RpTransfer.rpU.GetChildNdText(objDocElement, "label"))

            ' Set document into the enclosure
            Call objDocEncElm.SetContent(objDocElement, Me.RoleFolder)

            ' Make files with transformation templates
            Call objDocEncElm.CreateSrcTransformTemps(Me.RoleSubFolder)

            ' A failure or a stop in the second pass leaves the transformation templates of the
            ' remaining documents unmade.
            If objDocEncElm.RpError.Number <> 0 Then
                mobjError.AdoptContent(objDocEncElm.RpError)
                Exit Sub

            Else

                ' Check if the user did not intend to stop
                Application.DoEvents()
                If RpTransfer.rpFrmLdr.WizardStopEvent Then
                    mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                    Exit Sub
                End If
            End If
        Next

    End Sub

    Public Function SaveXds() As Boolean
        ' Saves XDS file and puts errors on the top if necessary

        SaveXds = mobjRoleDatXDS.Save(Me.RoleSubFolder)

        If SaveXds = False Then
            ' Report the error in the top
            mobjError.AdoptContent(mobjRoleDatXDS.RpError)
        End If
    End Function

    ''' <summary>
    ''' The role list combines the system lists, the interface and application lists and the
    ''' document selects, and is saved once at the end. A stop request leaves it unsaved.
    ''' </summary>
    Private Sub CreateDropdownLists()
        ' Creates all forms with drop down lists

        Dim objSelList As New CdatXML
        Dim objSelReduct As New CdatXML
        Dim objSelectChld As IXMLDOMElement
        Dim objDefSelNdLst As IXMLDOMNodeList
        Dim objOptnNdLst As IXMLDOMNodeList
        Dim objSelectNd As IXMLDOMElement
        Dim objOptionNd As IXMLDOMElement

        '-----------------------------
        ' Create new structure files
        '-----------------------------
        ' For List
        If objSelList.SetAsNew("role-drd-lists-syst", Me.RoleSubFolder) = False Then
            ' Report error and quite
            mobjError.AdoptContent(objSelList.RpError)
            Exit Sub

        Else

            ' For Lists
            If objSelReduct.SetAsNew("role-drd-lists", Me.RoleSubFolder) = False Then

                ' Report error and quite
                mobjError.AdoptContent(objSelReduct.RpError)
                Exit Sub

            Else

                '----------------------------------------
                ' Move all system lists into current document
                '---------------------------------------
                For Each objSelectChld In objSelList.SelectNodes("/*/select")

                    ' The system selects are moved into the role list before the interface,
                    ' application and document lists. Role selects with the same name as a system
                    ' select are therefore skipped below.
                    objSelReduct.DocumentElement.appendChild(objSelectChld)
                Next

                '================================================================================
                ' Make drop-down lists for all functional elements in file XDS to reflect needed action
                ' on MAIN FORMS
                '================================================================================
                ' Show interfaces in error message lists
                Call Me.CreateDrdInterfaces(objSelReduct.DocumentElement)

                ' Make a list of installed applications for rdi tags
                Call Me.CreateDrdApplications(objSelReduct.DocumentElement)

                ' Each select gets the same height rule and option processing. A select whose name
                ' is already in the list is skipped, so the first definition of a name wins,
                ' including the system lists moved in above.
                objDefSelNdLst = XDSDocument.selectNodes(RpTransfer.rXdU.XdsFinalDocRef & "/content//select")
                For Each objSelectNd In objDefSelNdLst

                    ' If the A_R_U-DRD is already is there do not create it once again
                    If objSelReduct.SelectNodes("/dropdown-lists/select[@name='" & objSelectNd.getAttribute("name") & "']").length = 0 Then

                        ' A deep clone is appended, so the role's XDS document keeps its own
                        ' select unchanged while the copy is reduced below.
                        objSelectChld = CType(objSelReduct.DocumentElement.appendChild(objSelectNd.cloneNode(True)), IXMLDOMElement)

                        ' Get number of possibilities to set the size of list (at most 10)
                        objOptnNdLst = objSelectChld.selectNodes("option")
                        ' The list height stays between 2 and PagesMaxDropdownSize. With a maximum
                        ' of 10, one option gives 2, five give 5 and thirty give 10. The count is
                        ' taken before read-only, conditional and removed options are handled, so
                        ' options removed below are still counted.
                        If objOptnNdLst.length < 2 Then
                            objSelectChld.setAttribute("size", "2")
                        ElseIf objOptnNdLst.length > RpTransfer.rpSettings.AppSettings.PagesMaxDropdownSize Then
                            objSelectChld.setAttribute("size", CStr(RpTransfer.rpSettings.AppSettings.PagesMaxDropdownSize))
                        Else
                            objSelectChld.setAttribute("size", CStr(objOptnNdLst.length))
                        End If

                        ' Remove read only options
                        For Each objOptionNd In objOptnNdLst
                            ' Options whose access starts with "r" stay listed but are disabled.
                            ' The access, secrecy-lev and section attributes are then dropped so
                            ' they do not reach the generated list.
                            If Left(RpTransfer.rpU.GetAttribute(objOptionNd, "access"), 1) = "r" Then objOptionNd.setAttribute("disabled", "disabled")
                            ' There has no right to be nor secrecy-lev attr
                            If Not objOptionNd.getAttributeNode("access") Is Nothing Then objOptionNd.removeAttribute("access")
                            If Not objOptionNd.getAttributeNode("secrecy-lev") Is Nothing Then objOptionNd.removeAttribute("secrecy-lev")
                            If Not objOptionNd.getAttributeNode("section") Is Nothing Then objOptionNd.removeAttribute("section")

                            ' Remove all unwanted information
                            While Not objOptionNd.selectSingleNode("*") Is Nothing
                                objOptionNd.removeChild(objOptionNd.selectSingleNode("*"))
                            End While

                            ' The content attribute becomes the option text and is then removed.
                            If Not objOptionNd.getAttributeNode("content") Is Nothing Then
                                objOptionNd.text = objOptionNd.getAttribute("content")
                                objOptionNd.removeAttribute("content")
                            End If

                            ' Remove out of condition options and translate visibility condition into js
                            If Not objOptionNd.getAttributeNode("appear-if") Is Nothing Then
                                ' ~kwnone and ~kwoutput options are removed, and ~kwinput or an
                                ' empty condition marks the option as input only. Any other value
                                ' is translated to a script condition in data-ai-js, and appear-if
                                ' is then removed in every branch that keeps the option.
                                Select Case objOptionNd.getAttribute("appear-if")
                                    ' These options are removed from the list entirely.
                                    Case "~kwnone", "~kwoutput"
                                        objOptionNd.parentNode.removeChild(objOptionNd)

                                    ' An empty appear-if is treated like ~kwinput, so the option
                                    ' is shown for input only.
                                    Case "~kwinput", ""

                                        ' Any existing script condition is removed before the
                                        ' option is marked input only.
                                        Call RpTransfer.rpU.RemoveAttribute(objOptionNd, "data-ai-js")
                                        objOptionNd.setAttribute("input", "only")
                                        objOptionNd.removeAttribute("appear-if")

                                    ' The translation receives "segment" and "b" as its second and
                                    ' third arguments for every option.
                                    Case Else
                                        ' Translate CRDS appear-if conditions to js
                                        objOptionNd.setAttribute("data-ai-js", RpTransfer.rpU.TranslateExprToJS(objOptionNd.getAttribute("appear-if"), "segment", "b"))
                                        objOptionNd.removeAttribute("appear-if")

                                End Select
                            End If

                        Next

                    End If

                    ' Check if the user did not intend to stop
                    Application.DoEvents()
                    If RpTransfer.rpFrmLdr.WizardStopEvent Then
                        mobjError.AdoptContent(RpTransfer.bdGenerateError007)
                        Exit Sub
                    End If
                Next

                ' Save the document
                If objSelReduct.Save = False Then

                    ' Report the error and quit
                    mobjError.AdoptContent(objSelReduct.RpError)

                Else
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds an _interfaces select with one option per interface; the value is the name and the text
    ''' is the label. Four interfaces give Min(5, 7) = 5 rows, and ten give 7.
    ''' </summary>
    Private Sub CreateDrdInterfaces(ByRef objDrdRoot As IXMLDOMElement)
        ' Makes a drop down list with interfaces

        Dim objInftsNodes As IXMLDOMNodeList
        Dim objIntfaceElement As IXMLDOMElement
        Dim objAppElement As IXMLDOMElement
        Dim objOptionElement As IXMLDOMElement

        ' Get interfaces list
        objInftsNodes = XDSDocument.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef")

        ' Create interfaces select node
        objIntfaceElement = RpTransfer.rpU.InsertElm(objDrdRoot, "select")
        ' The list is built in the role's drop-down document passed in, which CreateDropdownLists
        ' saves afterwards.
        objIntfaceElement.setAttribute("name", "_interfaces")
        ' Use three rows because two are system ones driven form metabase and current date
        objIntfaceElement.setAttribute("size", CStr(RpTransfer.rpU.Min(objInftsNodes.length + 1, 7)))

        ' Go through all interfaces and insert them
        For Each objAppElement In objInftsNodes

            ' Add an option to select node
            objOptionElement = RpTransfer.rpU.InsertElm(objIntfaceElement, "option")
            objOptionElement.setAttribute("value", RpTransfer.rpU.GetChildNdText(objAppElement, "name"))
            objOptionElement.text = RpTransfer.rpU.GetChildNdText(objAppElement, "label")
        Next

        ' Check if the user did not intend to stop
        Application.DoEvents()
        If RpTransfer.rpFrmLdr.WizardStopEvent Then
            mobjError.AdoptContent(RpTransfer.bdGenerateError007)
            Exit Sub
        Else
        End If
    End Sub

    Private Sub CreateDrdApplications(ByRef objDrdRoot As IXMLDOMElement)
        ' Makes a drop down list with applications

        Dim objAppElement As IXMLDOMElement
        Dim objSelElement As IXMLDOMElement
        Dim objOptionElement As IXMLDOMElement

        ' Create applications select node
        objSelElement = RpTransfer.rpU.InsertElm(objDrdRoot, "select")
        objSelElement.setAttribute("name", "_app_list")
        ' Use three rows because two are system ones driven form metabase and current date
        objSelElement.setAttribute("size", CStr(RpTransfer.rpU.Min(RpTransfer.rpSettings.AppSettings.ApplicationNdList.length + 1, 7)))

        ' Go through all apps and insert them
        For Each objAppElement In RpTransfer.rpSettings.AppSettings.ApplicationNdList

            ' Add an option to select node
            objOptionElement = RpTransfer.rpU.InsertElm(objSelElement, "option")
            ' Both the value and the text of each option are the application name.
            objOptionElement.setAttribute("value", objAppElement.text)
            objOptionElement.text = objAppElement.text
        Next

        ' Check if the user did not intend to stop
        Application.DoEvents()
        If RpTransfer.rpFrmLdr.WizardStopEvent Then
            mobjError.AdoptContent(RpTransfer.bdGenerateError007)
            Exit Sub
        Else
        End If
    End Sub

    ''' <summary>
    ''' Only an element named "role" is accepted. For anything else, including Nothing, mblnWasSet
    ''' stays False and most public members do nothing.
    ''' </summary>
    Public Sub SetContent(ByRef objRoleElement As IXMLDOMElement)
        ' Set an information about the Role

        ' Initialize
        mblnWasSet = False

        ' Check if data are assigned
        If objRoleElement Is Nothing Then
            Exit Sub
        Else

            ' Check if the are really data about Role
            If objRoleElement.nodeName = "role" Then
                ' The element is kept by reference, so property setters change the role element in
                ' its owning document.
                mobjRoleElement = objRoleElement
            Else
                Exit Sub
            End If
        End If

        ' Return confirmation
        mblnWasSet = True
        ' Clearing this makes the next XDSDocument read load the file of the newly set role.
        mblnWasXDSLoaded = False
    End Sub

    Private Sub CreateOneRoleParameter(ByRef strParameterName As String)
        ' Creates one new parameter in XML file for the role

        Dim objParamElement As IXMLDOMElement
        objParamElement = CType(mobjRoleElement.ownerDocument.createElement(strParameterName), IXMLDOMElement)
        mobjRoleElement.appendChild(objParamElement)
        ' No need to return
    End Sub

    Public ReadOnly Property RoleSubFolder() As String
        ' Meaning subfolder for specific role - serve as name of role

        Get
            ' The folder name is the Id left-padded with zeros to seven characters. Id "42" gives
            ' "R0000042". Only the last seven characters are kept, so Id "12345678" gives
            ' "R2345678".
            RoleSubFolder = "R" & Right("00000000" & Me.Id, 7)
        End Get
    End Property

    Public ReadOnly Property RoleFolder() As String
        ' Meaning the folder for particular Role in system including subfolder

        Get
            RoleFolder = ""

            If mblnWasSet Then
                RoleFolder = RpTransfer.rpSettings.configVer.FoldersVersion & "\" & RpTransfer.rpSettings.System_Renamed.SfRoles & "\" & Me.RoleSubFolder
            End If
        End Get
    End Property

    Public Property FolderCreated() As Boolean
        ' Says if in sequence is a folder for the Ddocument currently created

        Get
            If mblnWasSet Then
                ' A missing attribute comes back from getAttribute as DBNull and reads as False.
                ' When the role is not set, the default False is returned.
                If IsDBNull(mobjRoleElement.getAttribute("folder-created")) Then
                    FolderCreated = False
                Else
                    FolderCreated = RpTransfer.rpU.ConvAttrToBln(mobjRoleElement, "folder-created")
                End If
            End If
        End Get
        Set(ByVal Value As Boolean)
            If mblnWasSet Then mobjRoleElement.setAttribute("folder-created", RpTransfer.rpU.ConvertFromBoolean(Value))
        End Set
    End Property

    Public Property AnyVersionChanges() As Boolean
        ' Flag if there were any changes in the document definition

        Get
            ' Get out immediatelly if data are not updated and should be all ok
            AnyVersionChanges = RpTransfer.rpSettings.ConfigVer.CreationUpdateOnly <> True
            ' In update-only mode, True comes from updating the whole role or from any-updating
            ' equal to WholeVersCode.
            If AnyVersionChanges = True Then
            ElseIf Me.UpdatingWholeRole Then
                ' Updating whole role
                AnyVersionChanges = True
            Else
                ' Get if was set as anwKey function
                AnyVersionChanges = RpTransfer.rpU.GetAttribute(mobjRoleElement, "any-updating") = RpTransfer.rpSettings.ConfigVer.WholeVersCode
            End If
        End Get
        Set(ByVal Value As Boolean)

            ' Does not set in create-updates-only mode
            If Me.AnyVersionChanges = Value Then Exit Property

            ' Set correct code according version change present
            mobjRoleElement.setAttribute("any-updating", RpTransfer.rpSettings.ConfigVer.WholeVersCode)
            ' True writes WholeVersCode, which the getter compares against. For False the
            ' attribute is written and then removed, leaving none.
            If Value = False Then mobjRoleElement.removeAttribute("any-updating")
        End Set
    End Property

    Public Property FilesCreated() As Boolean
        ' Says if in morder are all files needed by the document

        Get
        End Get
        Set(ByVal Value As Boolean)
            If mblnWasSet Then mobjRoleElement.setAttribute("files-created", RpTransfer.rpU.ConvertFromBoolean(Value))
        End Set
    End Property

    Public Property FilesCopied() As Boolean
        ' Says if in sequence are all files needed by the document copied

        Get
            If mblnWasSet Then
                If IsDBNull(mobjRoleElement.getAttribute("files-copied")) Then
                    FilesCopied = False
                Else
                    FilesCopied = RpTransfer.rpU.ConvAttrToBln(mobjRoleElement, "files-copied")
                End If
            End If
        End Get
        Set(ByVal Value As Boolean)
            If mblnWasSet Then mobjRoleElement.setAttribute("files-copied", RpTransfer.rpU.ConvertFromBoolean(Value))
        End Set
    End Property

    Public Property SecrecyLev() As Short
        ' Level of secrecy of this role

        Get
            ' "0" is prefixed so that a missing or empty secrecy-lev reads as 0. "3" becomes "03",
            ' which reads as 3.
            If mblnWasSet Then SecrecyLev = CShort("0" & RpTransfer.rpU.GetChildNdText(mobjRoleElement, "secrecy-lev"))
        End Get
        Set(ByVal Value As Short)
            ' The secrecy-lev child must already exist; this sets its text only.
            If mblnWasSet Then mobjRoleElement.selectSingleNode("secrecy-lev").text = CStr(Value)
        End Set
    End Property

    Public Property Sections() As IXMLDOMElement
        ' Members of this role

        Get
            If Not mblnWasSet Then Exit Property
            Sections = CType(mobjRoleElement.selectSingleNode("sections"), IXMLDOMElement)
        End Get
        Set(ByVal Value As IXMLDOMElement)
            Dim objRemoveElm As IXMLDOMElement
            Dim objNewElm As IXMLDOMElement

            If Not mblnWasSet Then Exit Property
            ' The role must already have a sections child, which is replaced by a deep copy of
            ' Value. The caller's element is left where it was.
            objRemoveElm = CType(mobjRoleElement.selectSingleNode("sections"), IXMLDOMElement)
            mobjRoleElement.removeChild(objRemoveElm)
            objNewElm = CType(Value.cloneNode(True), IXMLDOMElement)
            mobjRoleElement.appendChild(objNewElm)
        End Set
    End Property

    Public Property TypeOfDistance() As String
        ' Type of role - Tool/form

        Get
            If mblnWasSet Then TypeOfDistance = CStr(mobjRoleElement.getAttribute("type"))
        End Get
        Set(ByVal Value As String)
            If mblnWasSet Then mobjRoleElement.setAttribute("type", Value)
        End Set
    End Property

    Public Property Id() As String
        ' Role ID

        Get
            If mblnWasSet Then Id = RpTransfer.rpU.GetChildNdText(mobjRoleElement, "id")
        End Get
        Set(ByVal Value As String)
            ' The id child must already exist; this sets its text only.
            If mblnWasSet Then mobjRoleElement.selectSingleNode("id").text = Value
        End Set
    End Property

    Public ReadOnly Property UpdateCondition() As String

        ' Gets update condition for this object to process only those documents which were updated

        Get
            ' An empty condition selects every document of the role. Otherwise the global
            ' condition is appended as a predicate to the document selects.
            If Me.UpdatingWholeRole Then
                UpdateCondition = ""
            Else
                UpdateCondition = RpTransfer.rpSettings.configVer.UpdateCondition
            End If
        End Get
    End Property

    ''' <summary>
    ''' The whole role is processed when not in update-only mode, when the role is new in this
    ''' version, or when the role element has an updating attribute with any value.
    ''' </summary>
    Public ReadOnly Property UpdatingWholeRole() As Boolean
        ' Returns True if the role was marked to be updated in whole

        Get

            ' Check if must be processed just because it is creation mode
            UpdatingWholeRole = Not RpTransfer.rpSettings.ConfigVer.CreationUpdateOnly

            ' Check global variable Me.NewInVerOrUpd
            If UpdatingWholeRole Then
            ElseIf Me.NewInVersion Then
                ' Is new role
                UpdatingWholeRole = True
            Else
                ' Last check for updating whole role
                UpdatingWholeRole = mobjRoleElement.getAttributeNode("updating") Is Nothing = False
            End If
        End Get
    End Property

    Public ReadOnly Property XMLRoleElement() As IXMLDOMElement
        ' XMLRoleElement for another functions with alien XML DOM

        Get
            ' Gives other code direct access to the role element.
            XMLRoleElement = mobjRoleElement
        End Get
    End Property

    Public Property XDSDocument() As DOMDocument60
        ' Property returning XDS document file object of particular role

        Get
            ' The XDS file is read once per SetContent. Later calls return the same DOM, so
            ' changes made by one step, such as removed groups, are seen by every later step.
            If mblnWasXDSLoaded = False Then

                Call mobjRoleDatXDS.Load(Me.RoleSubFolder)
                If mobjRoleDatXDS.RpError.Number <> 0 Then

                    ' Report the error and quit
                    mobjError.AdoptContent(mobjRoleDatXDS.RpError)
                    mobjError.Description = mobjError.Description & vbNewLine & _
                                                RpTransfer.rpLang("CblvCrpSingleRole", 1, 4, 1) & Me.Id & _
                                                RpTransfer.rpLang("CblvCrpSingleRole", 1, 4, 2)

                    ' If reading is unseccessful mark the role as not set
                    XDSDocument = Nothing
                    ' A failed load returns Nothing and clears mblnWasSet. Public methods that
                    ' check that flag then do nothing for this role.
                    mblnWasSet = False
                    Exit Property
                End If

                ' Ensure that for every role and item is loaded only once
                mblnWasXDSLoaded = True
            End If

            ' Set doc object finally
            XDSDocument = mobjRoleDatXDS.DOM
        End Get
        Set(ByVal Value As DOMDocument60)
            Call mobjRoleDatXDS.SetContent(Value, Me.RoleFolder, False)

            ' Ensure that for every role and item is loaded only once
            mblnWasXDSLoaded = Not Value Is Nothing
            ' Setting Nothing clears both flags, so the role counts as not set until SetContent is
            ' called again.
            mblnWasSet = Not Value Is Nothing
        End Set
    End Property

    Public ReadOnly Property DocumentListInRole() As IXMLDOMNodeList
        ' Property returning XDS document file object of particular role

        Get
            ' Get all documents belonging to this role
            DocumentListInRole = Me.XDSDocument.selectNodes(RpTransfer.rXdU.XdsFinalDocRef)
        End Get
    End Property

    Public ReadOnly Property RpError() As CError
        ' Public read only value of object error

        Get
            ' Callers read errors from this shared object after any step.
            RpError = mobjError
        End Get
    End Property

    Public Property NewInVersion() As Boolean
        ' Flag if role was newly added in version update

        Get
            ' Returs flag
            NewInVersion = mblnNewInVersion
        End Get
        Set(ByVal Value As Boolean)
            ' Setting True makes UpdatingWholeRole return True when in update-only mode.
            mblnNewInVersion = Value
        End Set
    End Property

    Public Function AreYouInSection(ByRef strSectionName As String) As Boolean
        ' If you are in GroupSection

        If mobjRoleElement.selectNodes("sections/section[.='" & strSectionName & "']").length > 0 Then
            ' The section name is matched against the full text of each section node.
            AreYouInSection = True
        Else
            AreYouInSection = False
        End If
    End Function

    ''' <summary>
    ''' The section's level attribute is used when it is non-zero. A missing section or a level of 0
    ''' falls back to the global SecrecyLev, while a non-zero section level lower than the global
    ''' one is kept.
    ''' </summary>
    Public Function SecrecyLevBySection(ByRef strSectionName As String) As Short
        ' Returns secrecy level by the section level or, in the default case, by global level

        If mblnWasSet Then

            ' Try if there is a special section level
            SecrecyLevBySection = RpTransfer.rpU.ConvAttrToInt(mobjRoleElement.selectSingleNode("sections/section[.='" & strSectionName & "']"), "level")

            ' If is not or is lower leave it be the global level
            If SecrecyLevBySection = 0 Then SecrecyLevBySection = Me.SecrecyLev
        End If
    End Function

    ' Returns all languages list of applications
    Private ReadOnly Property AppLangsArr() As String()
        Get
            ' The language list is fetched once per role object and kept. Entry 0 goes with the
            ' plain label attributes, and entries from 1 up are written as language-specific
            ' properties, which is why the language loops in this class start at 1.
            If mstrLangsList Is Nothing Then mstrLangsList = RpTransfer.rpSettings.AppSettings.BasicCustomerGetAppLangList(True)
            Return mstrLangsList
        End Get
    End Property

End Class
