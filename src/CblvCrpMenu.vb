' Keeps a cursor on one menu element inside an MSXML menu document and edits that menu, its sub
' items and their per-language texts. A menu is opened with SetMainMenuIn, SetSubMenuIn or the
' MenuElement setter. Each of these turns on the WasSet flag, and most accessors check it first,
' returning an empty value or doing nothing while it is off. Main menus live either inline under a
' menu-group of a menu-file document or in a separate main-menu-file document held by a CdatXML
' object, which CloseMainMenu saves. SetSubItem moves a second cursor to a sub item, and the
' language properties write lang children for the code that NextLangCode stores on the document
' root, so that code must be set first.
Option Compare Text
Option Explicit On

Imports sellaVan.RpTransfer
Imports MSXML2

''' <summary>
''' mobjMenuElement is the current menu and mobjActualSubItemElm the current sub item; the open
''' methods reset the sub item to Nothing. mobjDatMainMn holds the separate main-menu document,
''' mstrSeparType keeps its type for SetNewMainMenuDoc, and its failures are copied into mobjError,
''' which is read through RpError.
''' </summary>
Friend Class CblvCrpMenu
    '##ModelId=5669B7D5031E
    Private mobjMenuElement As IXMLDOMElement
    '##ModelId=5669B7D600AB
    Private mobjActualSubItemElm As IXMLDOMElement
    '##ModelId=5669B7D600E5
    Private mstrAppLangCode As String = ""
    '##ModelId=5669B7D6011F
    Private mobjDatMainMn As New CdatXML
    '##ModelId=5669B7D60159
    Private mstrSeparType As String
    '##ModelId=5669B7D60193
    Private mblnWasSet As Boolean
    '##ModelId=5669B7D601F8
    Private mobjError As New CError

    '##ModelId=5669B7D6023B
    Public Sub SetSubMenuIn(ByRef objParentMenu As CblvCrpMenu, ByRef strName As String)
        ' The parent must already be set, because SetSubItem returns Nothing otherwise. Since the
        ' parent's sub item is reused, calling this twice with one name edits the same element
        ' instead of adding a second one.
        mobjMenuElement = objParentMenu.SetSubItem(strName)
        mobjMenuElement.setAttribute("type", "menu")
        mobjActualSubItemElm = Nothing
        mblnWasSet = True
    End Sub

    '##ModelId=5669B7D602EE
    Public Overloads Function SetMainMenuIn(ByRef objOwnerDOM As DOMDocument60, _
                                ByRef strName As String, _
                                Optional ByRef strMenuGroupName As String = "", _
                                Optional ByRef strSeparType As String = "", _
                                Optional ByRef strSfName As String = "", _
                                Optional ByRef blnNewFile As Boolean = False, _
                                Optional ByRef strRoleSbF As String = "") As Boolean
        Dim objElm As IXMLDOMElement

        ' A Nothing or empty group name falls back to "general", so a main menu always belongs to
        ' a named group.
        If IsNothing(strMenuGroupName) Then strMenuGroupName = "general"
        If strMenuGroupName = "" Then strMenuGroupName = "general"
        If IsNothing(strSeparType) Then strSeparType = ""
        If IsNothing(strSfName) Then strSfName = ""
        ' Stored before any branch because SetNewMainMenuDoc reads this field, not an argument,
        ' when it creates a new document.
        mstrSeparType = strSeparType
        ' When the given document is itself a main-menu-file, the main element is looked up there
        ' by both name and group and appended if missing. No previously open menu is closed on
        ' this path.
        If objOwnerDOM.documentElement.nodeName = "main-menu-file" Then
            mobjActualSubItemElm = Nothing
            mobjDatMainMn.SetContent(objOwnerDOM, strSeparType, strRoleSbF, strSfName, 0, "", False)
            mobjMenuElement = mobjDatMainMn.SelectSingleNode("/main-menu-file/" & _
               "main[@name='" & strName & "' and @group='" & strMenuGroupName & "']")
            If mobjMenuElement Is Nothing Then
                mobjMenuElement = mobjDatMainMn.DocumentElement.appendChild((mobjDatMainMn.CreateElement("main")))
                Call mobjMenuElement.setAttribute("group", strMenuGroupName)
                Call mobjMenuElement.setAttribute("name", strName)
            End If
        Else
            ' Opening an inline main menu first closes the one still open, so a separate file from
            ' the last call gets saved. If that save fails, the function returns False with the
            ' error in RpError and nothing else changed.
            If mblnWasSet Then
                If CloseMainMenu() = False Then
                    Exit Function
                End If
            End If
            mobjActualSubItemElm = Nothing
            ' In a menu-file, main elements sit under menu-group elements, so the lookup goes by
            ' group name and then by main name.
            mobjMenuElement = objOwnerDOM.selectSingleNode( _
               "/menu-file/menu-group[@name='" & strMenuGroupName & "']/main[@name='" & strName & "']")
            If mobjMenuElement Is Nothing Then
                ' The group is created on first use, so the selection that follows finds the group
                ' to add to.
                If objOwnerDOM.selectNodes( _
                  "/menu-file/menu-group[@name='" & strMenuGroupName & "']").length = 0 Then
                    rpU.InsertElm((objOwnerDOM.documentElement), "menu-group", False, Nothing, "", False).setAttribute("name", strMenuGroupName)
                End If
                objElm = objOwnerDOM.selectSingleNode("/*/menu-group[@name='" & strMenuGroupName & "']")
                ' A non-empty separate type means the main menu lives in its own file held by
                ' mobjDatMainMn, and the menu element then points into that document, not into
                ' objOwnerDOM.
                If strSeparType <> "" Then
                    If blnNewFile Then
                        ' With blnNewFile the separate document is built from scratch, and its
                        ' main element gets a file-name attribute.
                        SetNewMainMenuDoc(strMenuGroupName, strName, strRoleSbF, strSfName, True)
                    Else
                        ' On a load failure control jumps to LoadFailed, so the function returns
                        ' False and WasSet stays off.
                        If Not mobjDatMainMn.Load(strSeparType, strRoleSbF, strSfName, 0, "", False, False) Then
                            GoTo LoadFailed
                        End If
                        mobjMenuElement = mobjDatMainMn.SelectSingleNode("/main-menu-file/" & _
                           "main[@name='" & strName & "' and @group='" & strMenuGroupName & "']")
                        If mobjMenuElement Is Nothing Then
                            mobjMenuElement = rpU.InsertElm(mobjDatMainMn.DocumentElement, "main", False, Nothing, "", False)
                            Call mobjMenuElement.setAttribute("group", strMenuGroupName)
                            Call mobjMenuElement.setAttribute("name", strName)
                        End If
                    End If
                Else
                    ' Without a separate type the main element is created inline in the group,
                    ' with separate-file "false" and an empty file-name.
                    mobjMenuElement = rpU.InsertElm(objElm, "main", False, Nothing, "", False)
                    Call mobjMenuElement.setAttribute("name", strName)
                    Call mobjMenuElement.setAttribute("separate-file", "false")
                    Call mobjMenuElement.setAttribute("file-name", "")
                End If
            End If
        End If
        ' Every successful path reaches this point.
        mblnWasSet = True
        SetMainMenuIn = True
        mobjActualSubItemElm = Nothing
        Exit Function

LoadFailed:
        ' Only the load failure comes here; the CdatXML error is copied so callers can read it
        ' through RpError.
        mobjError.AdoptContent(mobjDatMainMn.RpError)
    End Function

    '##ModelId=5669B7D6038C
    Public Function CloseMainMenu() As Boolean
        ' A menu must have been opened, because the element is dereferenced here. Only a menu
        ' whose document root is main-menu-file is saved; an inline menu just has its flags reset.
        If mobjMenuElement.ownerDocument.documentElement.nodeName = "main-menu-file" Then
            ' If the save fails, the function returns False and WasSet stays on, so the menu
            ' remains open.
            If Not mobjDatMainMn.Save("", "", "", 0, "", False) Then
                mobjError.AdoptContent(mobjDatMainMn.RpError)
                Exit Function
            End If
        End If
        mblnWasSet = False
        CloseMainMenu = True
        mobjActualSubItemElm = Nothing
    End Function

    '##ModelId=5669B7D6026C
    Private Sub SetNewMainMenuDoc(ByRef strMenuGroupName As String, _
                                   ByRef strMenuName As String, _
                                   ByRef strRoleF As String, _
                                   ByRef strSfName As String, _
                                   Optional ByRef blnSetFileNm As Boolean = False)
        Dim objElm As IXMLDOMElement

        ' Uses mstrSeparType, which SetMainMenuIn assigns before calling this.
        Call mobjDatMainMn.SetAsNew(mstrSeparType, strRoleF, strSfName, 0, strMenuName, False)
        ' The new document gets a main-menu-file root with one main element carrying group and
        ' name, the same shape that the lookups in SetMainMenuIn search for.
        objElm = CType(mobjDatMainMn.DOM.appendChild(mobjDatMainMn.DOM.createElement("main-menu-file")), IXMLDOMElement)
        objElm = CType(objElm.appendChild(mobjDatMainMn.DOM.createElement("main")), IXMLDOMElement)
        Call objElm.setAttribute("group", strMenuGroupName)
        Call objElm.setAttribute("name", strMenuName)
        If blnSetFileNm Then
            ' The file-name joins the sub-folder name and the file name with "/". With strSfName
            ' "abc" and FileName "def" it becomes "abc/def"; with an empty strSfName it is just
            ' "def".
            Call objElm.setAttribute("file-name", IIf(strSfName = "", "", strSfName & "/") & mobjDatMainMn.FileName)
        End If
        mobjMenuElement = objElm
        mobjActualSubItemElm = Nothing
    End Sub

    '##ModelId=5669B7D7000F
    Public Function SetLikeSubItem(ByRef strName As String) As IXMLDOMElement
        ' Descends one level: the sub item named strName, found or created, becomes the current
        ' menu element with type "menu", so later SetSubItem calls add items beneath it. Returns
        ' Nothing when no menu is open.
        If Not mblnWasSet Then Exit Function
        mobjMenuElement = SetSubItem(strName)
        Call mobjMenuElement.setAttribute("type", "menu")
        SetLikeSubItem = mobjMenuElement
        mobjActualSubItemElm = Nothing
    End Function

    '##ModelId=5669B7D703A9
    Public Function SetSubItem(ByRef strName As String) As IXMLDOMElement
        If Not mblnWasSet Then Exit Function
        ' Only direct sub children are searched, so a name must be unique only within one menu. An
        ' existing sub with that name is reused rather than duplicated.
        SetSubItem = CType(mobjMenuElement.selectSingleNode("sub[@name='" & strName & "']"), IXMLDOMElement)
        If SetSubItem Is Nothing Then
            SetSubItem = CType(mobjMenuElement.appendChild(mobjMenuElement.ownerDocument.createElement("sub")), IXMLDOMElement)
            Call SetSubItem.setAttribute("name", strName)
        End If
        ' The item becomes the current sub item that LabelLang, DescrLang and TakeOverTheLangs
        ' write to.
        mobjActualSubItemElm = SetSubItem
        Call CompleteProperties(SetSubItem, "command")
    End Function

    '##ModelId=5669B7D7031F
    Private Function CompleteProperties(ByRef objElm As IXMLDOMElement, _
                                        Optional ByRef strAs As String = "") As Object
        ' Each attribute is passed to rpU.ComplOneElemAtt with a default value. The label default
        ' is the element's own name, and an empty strAs counts as "command".
        If strAs = "" Then strAs = "command"
        rpU.ComplOneElemAtt(objElm, "label", rpU.GetAttribute(objElm, "name"))
        rpU.ComplOneElemAtt(objElm, "menu", "")
        rpU.ComplOneElemAtt(objElm, "menu-group", "")
        rpU.ComplOneElemAtt(objElm, "descr", "")
        rpU.ComplOneElemAtt(objElm, "available", "false")
        rpU.ComplOneElemAtt(objElm, "action", "")
        rpU.ComplOneElemAtt(objElm, "variable", "")
        rpU.ComplOneElemAtt(objElm, "icon", "")
        rpU.ComplOneElemAtt(objElm, "type", strAs)
        rpU.ComplOneElemAtt(objElm, "dad-path", "")
        rpU.ComplOneElemAtt(objElm, "short-path", "")
        rpU.ComplOneElemAtt(objElm, "lbl-path", "")
        rpU.ComplOneElemAtt(objElm, "specification", "")
        ' Only the "menu" type gets separ-path, so items completed by SetSubItem as commands do
        ' not get it, even after SetLikeSubItem retypes them.
        If strAs = "menu" Then rpU.ComplOneElemAtt(objElm, "separ-path", "")
    End Function

    '##ModelId=5669B7D701B5
    Public Property MenuElement() As IXMLDOMElement
        '##ModelId=5669B7D70211
        Get
            Return mobjMenuElement
        End Get
        '##ModelId=5669B7D7024A
        Set(ByVal Value As IXMLDOMElement)
            ' Adopts any element as the current menu, completes its attributes as a menu and marks
            ' it set. Unlike the open methods, it leaves the current sub item untouched.
            mobjMenuElement = Value
            Call CompleteProperties(Value, "menu")
            mblnWasSet = True
        End Set
    End Property

    '##ModelId=5669B7D703EE
    Public Property ActualSubItemElement() As IXMLDOMElement
        '##ModelId=5669B7D7042E
        Get
            Return mobjActualSubItemElm
        End Get
        '##ModelId=5669B7D70467
        Set(ByVal Value As IXMLDOMElement)
            Dim strAtt As String
            If mobjMenuElement Is Nothing Then Exit Property
            If Value Is Nothing Then
                mobjActualSubItemElm = Nothing
            Else
                ' Checks that Value is a direct child of the menu element. It tags Value with a
                ' temporary attribute, e.g. "_check_347" at millisecond 347, and looks for a child
                ' that carries it. Any child element qualifies, not only sub, and if Value is not
                ' a child the current sub item is kept.
                strAtt = "_check_" & Now.Millisecond
                Call Value.setAttribute(strAtt, "")
                If Not mobjMenuElement.selectSingleNode("*[@" & strAtt & "]") Is Nothing Then
                    mobjActualSubItemElm = Value
                End If
                ' The marker is removed in both outcomes, so the document is left as it was.
                Call Value.removeAttribute(strAtt)
            End If
        End Set
    End Property

    '##ModelId=5669B7D704B9
    Public ReadOnly Property SubItems() As IXMLDOMNodeList
        '##ModelId=5669B7D704EE
        Get
            ' Without an open menu the property yields Nothing.
            If Not mblnWasSet Then Exit Property
            Return mobjMenuElement.selectNodes("sub")
        End Get
    End Property

    '##ModelId=5669B7D7050C
    Public ReadOnly Property OwnerDOM() As DOMDocument60
        '##ModelId=5669B7D70541
        Get
            If Not mblnWasSet Then Exit Property
            Return CType(mobjMenuElement.ownerDocument, DOMDocument60)
        End Get
    End Property

    '##ModelId=5669B7D7055C
    Public ReadOnly Property RpError() As CError
        '##ModelId=5669B7D7057C
        Get
            Return mobjError
        End Get
    End Property

    '##ModelId=5669B7D70596
    Public Property Name() As String
        '##ModelId=5669B7D705AA
        Get
            If Not mblnWasSet Then Return ""
            Return mobjMenuElement.getAttribute("name")
        End Get
        '##ModelId=5669B7D705D3
        Set(ByVal Value As String)
            If Not mblnWasSet Then Exit Property
            Call mobjMenuElement.setAttribute("name", Value)
        End Set
    End Property

    '##ModelId=5669B7D8003D
    Public Property Label() As String
        '##ModelId=5669B7D8004C
        Get
            If Not mblnWasSet Then Return ""
            Return mobjMenuElement.getAttribute("label")
        End Get
        '##ModelId=5669B7D80071
        Set(ByVal Value As String)
            If Not mblnWasSet Then Exit Property
            Call mobjMenuElement.setAttribute("label", Value)
        End Set
    End Property

    '##ModelId=5669B7D800A8
    Public Property Descr() As String
        '##ModelId=5669B7D800B7
        Get
            If Not mblnWasSet Then Return ""
            Return mobjMenuElement.getAttribute("descr")
        End Get
        '##ModelId=5669B7D800DC
        Set(ByVal Value As String)
            If Not mblnWasSet Then Exit Property
            Call mobjMenuElement.setAttribute("descr", Value)
        End Set
    End Property

    '##ModelId=5669B7D8022D
    Public Property Available() As Boolean
        '##ModelId=5669B7D8023C
        Get
            ' Yields False when no menu is open.
            If Not mblnWasSet Then Exit Property
            Return rpU.ConvAttrToBln(mobjMenuElement, "available")
        End Get
        '##ModelId=5669B7D80276
        Set(ByVal Value As Boolean)
            If Not mblnWasSet Then Exit Property
            Call mobjMenuElement.setAttribute("available", IIf(Value, "true", "false"))
        End Set
    End Property

    '##ModelId=5669B7D802AF
    Public Property Icon() As String
        '##ModelId=5669B7D802BE
        Get
            If Not mblnWasSet Then Return ""
            Return mobjMenuElement.getAttribute("icon")
        End Get
        '##ModelId=5669B7D802E8
        Set(ByVal Value As String)
            If Not mblnWasSet Then Exit Property
            ' The value is passed through rXdU.IconName before it is stored.
            Call mobjMenuElement.setAttribute("icon", rXdU.IconName(Value))
        End Set
    End Property

    '##ModelId=5669B7D9013B
    Public Property Image() As String
        '##ModelId=5669B7D90169
        Get
            Return rpU.GetAttribute(mobjMenuElement, "image")
        End Get
        '##ModelId=5669B7D90192
        Set(ByVal Value As String)
            If Not mblnWasSet Then Exit Property
            Call mobjMenuElement.setAttribute("image", Value)
        End Set
    End Property

    '##ModelId=5669B7D9027D
    Public Property TypeStr() As String
        '##ModelId=5669B7D902DC
        Get
            If Not mblnWasSet Then Return ""
            Return mobjMenuElement.getAttribute("type")
        End Get
        '##ModelId=5669B7D90316
        Set(ByVal Value As String)
            If Not mblnWasSet Then Exit Property
            Call mobjMenuElement.setAttribute("type", Value)
        End Set
    End Property

    '##ModelId=5669B7D903B8
    Public ReadOnly Property WasSet() As Boolean
        '##ModelId=5669B7D903FB
        Get
            WasSet = mblnWasSet
        End Get
    End Property
    '##ModelId=5669B7D90437
    Public Sub TakeOverTheLangs(ByRef objSegmElem As IXMLDOMElement, Optional ByVal blnToMenuNode As Boolean = False)
        Dim objLangs As IXMLDOMNodeList
        Dim objLang As IXMLDOMElement
        Dim objL As IXMLDOMElement

        ' Copies label and descr from each lang child of objSegmElem that has a non-empty code
        ' into this object's lang elements, either on the menu or on the current sub item.
        If objSegmElem Is Nothing Then Exit Sub
        objLangs = objSegmElem.selectNodes("lang[@code!='']")
        For Each objLang In objLangs
            ' Setting NextLangCode routes the lang lookups below to this code; after the loop it
            ' remains set to the last copied code.
            Me.NextLangCode = objLang.getAttribute("code")
            If blnToMenuNode Then
                objL = GetMenuLangElem()
            Else
                ' This path needs a current sub item, because GetItemLangElem returns Nothing
                ' without one.
                objL = GetItemLangElem()
            End If
            objL.setAttribute("label", rpU.GetAttribute(objLang, "label"))
            objL.setAttribute("descr", rpU.GetAttribute(objLang, "descr"))
        Next objLang
    End Sub

    '##ModelId=5669B7D90525
    Private ReadOnly Property DefLangCode() As String
        '##ModelId=5669B7D9054A
        Get
            ' An empty cache means not yet loaded, so the setting is read on first use and then
            ' cached.
            If mstrAppLangCode = "" Then mstrAppLangCode = rpSettings.AppSettings.BasicCustomerDefaultLang
            Return mstrAppLangCode
        End Get
    End Property

    '##ModelId=5669B7D60252
    Public Property NextLangCode() As String
        '##ModelId=5669B7D60261
        Get
            If Not mblnWasSet Then Return ""
            ' The active code is stored as "_lg" on the document root, so every object editing the
            ' same document shares it.
            Return rpU.GetAttribute(mobjMenuElement.ownerDocument.documentElement, "_lg")
        End Get
        '##ModelId=5669B7D6028B
        Set(ByVal Value As String)
            Dim strCodes As String

            ' Empty codes, and calls made before a menu is open, are ignored.
            If Not mblnWasSet Or Value = "" Then Exit Property
            strCodes = rpU.GetAttribute(mobjMenuElement.ownerDocument.documentElement, "lang-codes")
            ' lang-codes lists each code once, in brackets. With "(en)" stored, setting "de" gives
            ' "(en)(de)", while setting "en" again leaves it unchanged. Under Option Compare Text
            ' this InStr check ignores case.
            If InStr(strCodes, "(" & Value & ")") <= 0 Then
                Call rpU.SetAttribute(mobjMenuElement.ownerDocument.documentElement, _
                                      "lang-codes", _
                                      strCodes & "(" & Value & ")", "")
            End If

            Call rpU.SetAttribute(mobjMenuElement.ownerDocument.documentElement, "_lg", Value, "")
        End Set
    End Property
    '##ModelId=5669B7D904F6
    Public Property LabelLang() As String
        '##ModelId=5669B7D90570
        Get
            If mblnWasSet Then
                ' Reading goes through GetItemLangElem, which creates the lang element when it is
                ' missing, so even a read can add a child to the sub item.
                Return rpU.GetAttribute(GetItemLangElem(), "label")
            End If
            Return ""
        End Get
        '##ModelId=5669B7D9059A
        Set(ByVal Value As String)
            If mblnWasSet Then
                Call rpU.SetAttribute(GetItemLangElem(), "label", Value, "")
            End If
        End Set
    End Property
    '##ModelId=5669B7D905D3
    Public Property DescrLang() As String
        '##ModelId=5669B7D90611
        Get
            If mblnWasSet Then
                Return rpU.GetAttribute(GetItemLangElem(), "descr")
            End If
            Return ""
        End Get
        '##ModelId=5669B7D90638
        Set(ByVal Value As String)
            If mblnWasSet Then
                Call rpU.SetAttribute(GetItemLangElem(), "descr", Value, "")
            End If
        End Set
    End Property
    '##ModelId=5669B7D90671
    Private Function GetItemLangElem() As IXMLDOMElement
        ' Needs an open menu, a non-empty NextLangCode and a current sub item, and returns Nothing
        ' otherwise. Because lookup is by code, a sub item holds at most one lang element per code
        ' created here.
        If mblnWasSet And Me.NextLangCode <> "" And Not mobjActualSubItemElm Is Nothing Then
            GetItemLangElem = CType(mobjActualSubItemElm.selectSingleNode("lang[@code='" & Me.NextLangCode & "']"), IXMLDOMElement)
            If GetItemLangElem Is Nothing Then
                GetItemLangElem = rpU.InsertElm(mobjActualSubItemElm, "lang", False, Nothing, "", False)
                Call GetItemLangElem.setAttribute("code", Me.NextLangCode)
            End If
        Else
            GetItemLangElem = Nothing
        End If
    End Function
    '##ModelId=5669B7D906AB
    Public Property MLabelLang() As String
        '##ModelId=5669B7D906FA
        Get
            If mblnWasSet Then
                ' Works like LabelLang but on the menu element itself, so reading may create its
                ' lang element as well.
                Return rpU.GetAttribute(GetMenuLangElem(), "label")
            End If
            Return ""
        End Get
        '##ModelId=5669B7D90727
        Set(ByVal Value As String)
            If mblnWasSet Then
                Call rpU.SetAttribute(GetMenuLangElem(), "label", Value, "")
            End If
        End Set
    End Property
    '##ModelId=5669B7D9075F
    Public Property MDescrLang() As String
        '##ModelId=5669B7D9079D
        Get
            If mblnWasSet Then
                Return rpU.GetAttribute(GetMenuLangElem(), "descr")
            End If
            Return ""
        End Get
        '##ModelId=5669B7D907C8
        Set(ByVal Value As String)
            If mblnWasSet Then
                Call rpU.SetAttribute(GetMenuLangElem(), "descr", Value, "")
            End If
        End Set
    End Property
    '##ModelId=5669B7D80337
    Private Function GetMenuLangElem() As IXMLDOMElement
        ' Mirrors GetItemLangElem for the menu element, creating a lang child for the current code
        ' on demand.
        If mblnWasSet And Me.NextLangCode <> "" And Not mobjMenuElement Is Nothing Then
            GetMenuLangElem = CType(mobjMenuElement.selectSingleNode("lang[@code='" & Me.NextLangCode & "']"), IXMLDOMElement)
            If GetMenuLangElem Is Nothing Then
                GetMenuLangElem = rpU.InsertElm(mobjMenuElement, "lang", False, Nothing, "", False)
                Call GetMenuLangElem.setAttribute("code", Me.NextLangCode)
            End If
        Else
            GetMenuLangElem = Nothing
        End If
    End Function

End Class
