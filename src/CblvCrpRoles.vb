' Loads the roles XML data through CdatXML, and can flag roles whose content differs from a
' last-build copy. It exposes the selected role nodes as CblvCrpSingleRole objects that are built
' only when first asked for. SetContent must run first: it loads the data, or at the first version
' creates and saves it, optionally marks changes, and then fills the node list that Length, Item
' and WasTheRoleInLastVersion index. Failures are copied into mobjError and read through RpError
' instead of being thrown. Option Compare Text makes string comparisons here, such as the section
' checks, case-insensitive.
Option Compare Text

Friend Class CblvCrpRoles

    Private mblnWasCreatedNewXML As Boolean ' obsolete
	Private mobjError As New CError
	''' <summary>
	''' Loaded on the first WasTheRoleInLastVersion call and kept; it is reset to Nothing when that
	''' load fails, so the next call tries again.
	''' </summary>
	Private mobjDatRolesLbo As CdatXML = Nothing ' lbo = last build - on first mark set
	Private mobjDatRoles As New CdatXML
    Private mblnWasSet As Boolean
	Private mobjRoleNodeList As MSXML2.IXMLDOMNodeList
	''' <summary>
	''' Cache that runs parallel to the indexes of mobjRoleNodeList; it is sized on the first Item
	''' call.
	''' </summary>
	Private mobjRoles() As CblvCrpSingleRole = Nothing
    Private mblnSpecialR01Only As Boolean
    Private mintSpecRoleNo As Short
    Public Sub SetContent(Optional ByRef blnSpecialR01Only As Boolean = False,
                          Optional ByRef intSpecRoleNo As Short = 0,
                          Optional ByRef blnMarkUpdating As Boolean = False) ' markUpdating = marks the xml only

        mblnSpecialR01Only = blnSpecialR01Only
        mintSpecRoleNo = intSpecRoleNo
        ' On a failed load outside the first version, the method returns with mblnWasSet still
        ' False, so IsIDInList and IsAnyNotCreatedRole answer False.
        If Not mobjDatRoles.Load("syst-exist-roles", "", "", 0, "", False, False) Then
            If Not rpSettings.AppSettings.AtTheFirstVersion Then
                mobjError.AdoptContent(mobjDatRoles.RpError)
                Return
            Else
                ' 170609 exception occurs at the first version when the dat file does not exist
                mobjDatRoles.RpError.Number = 0
                If Not mobjDatRoles.SetAsNew("syst-exist-roles", "", "", 0, "", False) Then
                    mobjError.AdoptContent(mobjDatRoles.RpError)
                    Return
                End If
                If Not mobjDatRoles.Save("", "", "", 0, "", False) Then
                    mobjError.AdoptContent(mobjDatRoles.RpError)
                    Return
                End If
            End If
        End If
        If blnMarkUpdating Then
            If Not MarkRoleUpdatings() Then Return
        End If
        If mblnSpecialR01Only Then
            ' The id is compared without quotes, so intSpecRoleNo 3 gives the filter
            ' /Roles/role[id=3].
            mobjRoleNodeList = mobjDatRoles.SelectNodes("/Roles/role[id=" & CStr(mintSpecRoleNo) & "]")
            ' When no role matches, error 138 is recorded and mblnWasSet stays False.
            If mobjRoleNodeList.length = 0 Then
                mobjError.ClassName = "CblvCrpRoles"
                mobjError.Description = rpLang("CblvCrpRoles", 1, 1, 1, False, "", False) & CStr(mintSpecRoleNo) & rpLang("CblvCrpRoles", 1, 1, 2, False, "", False)
                mobjError.Number = 138
                mobjError.ProcedureName = "SetContent"
                Exit Sub
            End If
        Else
            mobjRoleNodeList = mobjDatRoles.SelectNodes("/Roles/role")
        End If
        mblnWasSet = True
    End Sub
    ''' <summary>
    ''' Changes only the in-memory document; Save writes it out. Returns False, the default, when
    ''' the last-build copy cannot be loaded.
    ''' </summary>
    Private Function MarkRoleUpdatings() As Boolean
        Dim objNodeList As MSXML2.IXMLDOMNodeList
        Dim objNodeList_2 As MSXML2.IXMLDOMNodeList
        Dim objNode_2 As MSXML2.IXMLDOMElement
        Dim objNodeList_3 As MSXML2.IXMLDOMNodeList
        Dim objNode_3 As MSXML2.IXMLDOMElement
        Dim objDatRolesLbo As CdatXML
        Dim blnIsChanged As Boolean
        Dim lngCnt As Long

        objNodeList = mobjDatRoles.SelectNodes("/Roles/role")
        objDatRolesLbo = New CdatXML
        ' At the first version every role is marked, with no comparison.
        If rpSettings.AppSettings.AtTheFirstVersion Then
            ' 170530 exception occurs at the first version when the folder(-replicator\data) does not exist
            For Each objNode_2 In objNodeList
                objNode_2.setAttribute("updating", "")
            Next
            MarkRoleUpdatings = True
        Else
            If Not objDatRolesLbo.Load("syst-exist-roles", "", "", 0, "", False, True) Then
                mobjError.AdoptContent(objDatRolesLbo.RpError)
                ' Appends a localized line to the adopted error text before returning False.
                mobjError.Description = mobjError.Description & vbNewLine & rpLang("CblvCrpRoles", 1, 2, 1, False, "", False)
                Exit Function
            End If
            For Each objNode_2 In objNodeList
                blnIsChanged = False
                ' A role whose id is absent from the last-build copy counts as changed.
                objNode_3 = objDatRolesLbo.SelectSingleNode("/Roles/role[id='" & rpU.GetChildNdText(objNode_2, "id") & "']")
                If objNode_3 Is Nothing Then
                    blnIsChanged = True
                Else
                    ' secrecy-lev is compared as a number, so text such as 2 and 02 are treated as
                    ' equal.
                    If CLng(rpU.GetChildNdText(objNode_2, "secrecy-lev")) <> CLng(rpU.GetChildNdText(objNode_3, "secrecy-lev")) Then blnIsChanged = True
                    objNodeList_2 = objNode_2.selectNodes("sections/section")
                    objNodeList_3 = objNode_3.selectNodes("sections/section")
                    If objNodeList_2.length <> objNodeList_3.length Then blnIsChanged = True
                    ' Sections are compared by position, so reordering otherwise identical
                    ' sections counts as a change.
                    If Not blnIsChanged And objNodeList_2.length > 0 Then
                        For lngCnt = 0 To objNodeList_2.length - 1
                            blnIsChanged = (objNodeList_2.item(lngCnt).text <> objNodeList_3.item(lngCnt).text)
                            If blnIsChanged Then Exit For
                            blnIsChanged = (rpU.GetAttribute(objNodeList_2.item(lngCnt), "level") <> rpU.GetAttribute(objNodeList_3.item(lngCnt), "level"))
                            If blnIsChanged Then Exit For
                        Next
                    End If
                End If
                ' Setting the attribute and then removing it when nothing changed leaves it only
                ' on changed roles, and also clears stale marks from unchanged ones.
                objNode_2.setAttribute("updating", "")
                If Not blnIsChanged Then objNode_2.removeAttribute("updating")
            Next
            MarkRoleUpdatings = True
        End If
    End Function
    ''' <summary>
    ''' Builds a new object from the stored XML on every call and bypasses the Item cache; returns
    ''' Nothing before SetContent has succeeded or when the id is missing.
    ''' </summary>
    Public Function SelectRole(ByRef strRoleID As String) As CblvCrpSingleRole
        If Not IsIDInList(strRoleID) Then Return Nothing
        SelectRole = New CblvCrpSingleRole
        SelectRole.SetContent(mobjDatRoles.SelectSingleNode("/Roles/role[id='" & strRoleID & "']"))
    End Function
    Public Function IsIDInList(ByRef strRoleID As String) As Boolean
        If mblnWasSet Then
            IsIDInList = (mobjDatRoles.SelectNodes("/Roles/role[id='" & strRoleID & "']").length > 0)
        Else
            IsIDInList = False
        End If
    End Function
    Public Function IsAnyNotCreatedRole() As Boolean
        If mblnWasSet Then ' avoid the error - not set
            ' A role counts as not created when files-created is absent or holds any value other
            ' than true.
            IsAnyNotCreatedRole = (mobjDatRoles.SelectNodes("/Roles/role[@files-created!='true' or not(@files-created)]").length > 0)
        Else
            IsAnyNotCreatedRole = False
        End If
    End Function
    Public ReadOnly Property WasCreatedNewXML() As Boolean ' obsolete
        Get
            WasCreatedNewXML = mblnWasCreatedNewXML
        End Get
    End Property
    Public ReadOnly Property Length() As Long
        Get
            Length = mobjRoleNodeList.length
        End Get
    End Property
    ''' <summary>
    ''' lngTheRoleId serves both as a 1-based position, which must lie in 1..Length, and as the id
    ''' searched for. For example, id 2 with three roles loads the copy using the subfolder of
    ''' Item(1), then looks for role[id=2]. Returns False when the load fails.
    ''' </summary>
    Public Function WasTheRoleInLastVersion(ByVal lngTheRoleId As Long) As Boolean
        If lngTheRoleId <= 0 Then Return False
        If lngTheRoleId > mobjRoleNodeList.length Then Return False
        If mobjDatRolesLbo Is Nothing Then
            mobjDatRolesLbo = New CdatXML
            If Not mobjDatRolesLbo.Load("syst-exist-roles", Item(lngTheRoleId - 1).RoleSubFolder, "", 0, "", False, True) Then
                mobjError.AdoptContent(mobjDatRolesLbo.RpError)
                mobjDatRolesLbo = Nothing
                Exit Function
            End If
        End If
        Return (mobjDatRolesLbo.SelectSingleNode("/*/role[id=" & CStr(lngTheRoleId) & "]") IsNot Nothing)
    End Function
    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property
    ''' <summary>
    ''' The index is zero-based. Each wrapper is created once per index and reused until
    ''' ClearRoleObject drops it.
    ''' </summary>
    Public Function Item(ByRef lngIndex As Long) As CblvCrpSingleRole
        If lngIndex >= mobjRoleNodeList.length Or lngIndex < 0 Then Return Nothing
        If mobjRoles Is Nothing Then ReDim mobjRoles(mobjRoleNodeList.length - 1)
        If mobjRoles(lngIndex) Is Nothing Then
            mobjRoles(lngIndex) = New CblvCrpSingleRole
            mobjRoles(lngIndex).SetContent(mobjRoleNodeList.item(lngIndex))
        End If
        Item = mobjRoles(lngIndex)
    End Function
    Public Function Save() As Boolean
        ' In single-role mode nothing is written and the result is False.
        If mblnSpecialR01Only Then Exit Function
        Save = mobjDatRoles.Save("", "", "", 0, "", False)
        If Not Save Then
            mobjError.AdoptContent(mobjDatRoles.RpError)
        End If
    End Function
    ''' <summary>
    ''' Drops the cached wrapper so the next Item call rebuilds it from its node.
    ''' </summary>
    Public Sub ClearRoleObject(ByVal lngIndex As Long)
        If UBound(mobjRoles) < lngIndex Or lngIndex < 0 Then Exit Sub
        mobjRoles(lngIndex) = Nothing
    End Sub
End Class
