' Keeps three XML-backed settings stores: named design styles, actions-sortings maps for areas and
' operations, and version meta info for each server instance. The styles and meta-info documents
' are created on first use by StylesElem and MIGetRootElement. The add, set, remove and rename
' methods edit the DOM in memory and raise a changed flag for their store, which
' StylesProposalSave and the Changed properties read. Meta-info writes instead save the document
' themselves unless the caller defers the save, so several writes can share one save. Option
' Compare Text makes the string comparisons with = and Select Case in this class case-insensitive.
Option Compare Text

Imports MSXML2

Partial Friend Class CdatAppSets

    '''''''''''''''''''''''''''''''''''''''
    '   SECTION OF DESIGN-RELATED ITEMS
    '''''''''''''''''''''''''''''''''''''''

    '''''''''''''''''''''''''''''''''''''''
    '   Template Styles and Phrases (strings) customizing
    Private mblnStylesChgd As Boolean = False

    ''' <summary>
    ''' Drops the cached styles document so that the next StylesElem access loads it again from
    ''' storage, discarding any unsaved edits, and clears the pending-change flag to match.
    ''' </summary>
    Public Sub StylesInit()
        mobjStyles = Nothing
        mblnStylesChgd = False
    End Sub

    ''' <summary>
    ''' Loads the styles document lazily on first access. If loading fails, it builds a new empty
    ''' document with a "styles" root instead, so callers always get a root element to query and
    ''' insert into. The new document is not saved here.
    ''' </summary>
    Public ReadOnly Property StylesElem() As IXMLDOMElement
        Get
            If mobjStyles Is Nothing Then
                mobjStyles = New CdatXML
                With mobjStyles
                    If Not .Load("temps-seg-styles", "", "", 0, "", False, False) Then
                        Call .SetAsNew("temps-seg-styles", "", "", 0, "", False)
                        Call .AppendNewDocElement("styles")
                    End If
                End With
            End If
            Return mobjStyles.DocumentElement
        End Get
    End Property

    ''' <summary>
    ''' Saves only when edits are pending, and clears the flag only if the save succeeds. It returns
    ''' True when nothing is left unsaved: either there were no changes or the save worked. It
    ''' returns False when the save failed, and the flag stays set for a retry.
    ''' </summary>
    Public Function StylesProposalSave() As Boolean
        If mblnStylesChgd Then
            mblnStylesChgd = Not mobjStyles.Save("temps-seg-styles", "", "", 0, "", False)
        End If
        Return Not mblnStylesChgd
    End Function

    Public Function StylesNodeList() As IXMLDOMNodeList
        Return StylesElem.selectNodes("style")
    End Function
    ''' <summary>
    ''' The name is placed inside a quoted XPath predicate. A name that breaks the expression raises
    ''' an exception, which is caught and reported as "not found" (Nothing), the same result as an
    ''' empty name.
    ''' </summary>
    Public Function StylesGetNodeByName(ByVal strName As String) As IXMLDOMElement
        Try
            If strName = "" Then
                Return Nothing
            End If
            Return StylesElem.selectSingleNode("style" & "[@name='" & strName & "']")
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Adds a style only if none with this name exists yet. An existing element is returned
    ''' unchanged, and its value is not overwritten. Only a real insertion marks the styles as
    ''' changed.
    ''' </summary>
    Public Function StylesAdd(ByVal strName As String, Optional ByVal strValue As String = "") As IXMLDOMElement
        Dim objNode As IXMLDOMElement = StylesGetNodeByName(strName)
        If objNode Is Nothing Then
            With rpU
                objNode = .InsertElm(StylesElem, "style", False, Nothing, "", False)
            End With
            objNode.setAttribute("name", strName)
            objNode.setAttribute("value", strValue)
            mblnStylesChgd = True
        End If
        Return objNode
    End Function

    'Sets the design style
    '   - adds the new style in necessary, else changes the content of existing one
    Public Function StylesSetByName(ByVal strName As String, ByVal strValue As String) As IXMLDOMElement
        Dim objNode As IXMLDOMElement = StylesGetNodeByName(strName)
        If objNode Is Nothing Then
            objNode = StylesAdd(strName, strValue)
        Else
            ' Because of Option Compare Text, a new value that differs only in letter case counts
            ' as equal here. It is not written, and the flag is not raised.
            If objNode.getAttribute("value") = strValue Then
                Return objNode
            End If
            objNode.setAttribute("value", strValue)
        End If
        mblnStylesChgd = True
        Return objNode
    End Function

    ''' <summary>
    ''' Removes the first style matching the name. If no style matches, nothing changes and the flag
    ''' is left as it was.
    ''' </summary>
    Public Sub StylesRemoveByName(ByVal strName As String)
        Dim objNode As IXMLDOMElement = StylesGetNodeByName(strName)
        If Not objNode Is Nothing Then
            objNode.parentNode.removeChild(objNode)
            mblnStylesChgd = True
        End If
    End Sub

    ''' <summary>
    ''' An empty new name is ignored. A new name equal to the old one is also ignored, and under
    ''' Option Compare Text this includes a rename that only changes letter case. Uniqueness of the
    ''' new name is not checked, so the rename can create a second style with a name already in use.
    ''' </summary>
    Public Sub StylesChangeName(ByVal strOrigName As String, ByVal strNewName As String)
        If strNewName = "" Then
            Exit Sub
        End If
        If strNewName = strOrigName Then
            Exit Sub
        End If
        Dim objNode As IXMLDOMElement = StylesGetNodeByName(strOrigName)
        If Not objNode Is Nothing Then
            objNode.setAttribute("name", strNewName)
            mblnStylesChgd = True
        End If
    End Sub

    Public Function StylesGetValueByName(ByVal strName As String) As String
        ' When the style is missing, a Nothing element is passed to rpU.GetAttribute, so the
        ' result for a missing style depends on how that helper handles Nothing.
        Return rpU.GetAttribute(StylesGetNodeByName(strName), "value")
    End Function
    Public ReadOnly Property StylesChanged() As Boolean
        Get
            Return mblnStylesChgd
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''
    '   ACTIONS-SORTINGS SETTINGS
    '''''''''''''''''''''''''''''''''''''''

    Private mblnActSortsChgd As Boolean = False

    'Returns the level element that contains definitions of either main areas ('a') or operations ('o'),
    'adding the fact if returned xpath should include the condition for child-level actions
    Private Function ActSortsGetXPthByMode( _
                     ByRef strMode As String, _
                     Optional ByVal blnMainNdOnly As Boolean = False _
                                          ) As String
        ' Maps the mode to an absolute path. For example, mode "o" with blnMainNdOnly False gives
        ' "/acs:actions-sorting/acs:operations/acs:operation", and with True it gives only the
        ' container "/acs:actions-sorting/acs:operations". Under Option Compare Text, "A" and "O"
        ' match too. Any other mode yields "/xxx", which selects nothing, so lookups in unknown
        ' modes return Nothing or an empty list.
        Select Case strMode
            Case "a"
                Return "/acs:actions-sorting/acs:areas" & IIf(blnMainNdOnly = False, "/acs:area", "")
            Case "o"
                Return "/acs:actions-sorting/acs:operations" & IIf(blnMainNdOnly = False, "/acs:operation", "")
            Case Else
                Return "/xxx"
        End Select
    End Function

    'Returns the node-list with basic actions-sortings definitions (with filled code)
    '- strMode = "a" / "o": node-list for main areas / operations
    Public Function ActSortsNodeList(ByVal strMode As String) As IXMLDOMNodeList
        ' The predicate keeps only map elements whose code attribute exists and is non-empty, so
        ' elements with a blank code are left out of the list.
        Return ActSortsElem.selectNodes(ActSortsGetXPthByMode(strMode) & "[@code[.!='']]")
    End Function

    'Returns the map element by the code
    Public Function ActSortsGetNodeByCode( _
                        ByVal strCode As String, _
                        ByVal strMode As String _
                                              ) As IXMLDOMElement
        ' As with styles, an empty code or a code that breaks the quoted XPath predicate returns
        ' Nothing rather than raising.
        Try
            If strCode = "" Then
                Return Nothing
            End If
            Return ActSortsElem.selectSingleNode(ActSortsGetXPthByMode(strMode) & "[@code='" & strCode & "']")
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    'Adds the new map element with passed code
    Public Function ActSortsAdd( _
                        ByVal strCode As String, _
                        ByVal strMode As String, _
                        Optional ByVal strName As String = "", _
                        Optional ByVal strValue As String = "" _
                                               ) As IXMLDOMElement
        ' Inserts a map element only when none with this code exists in the given mode. The new
        ' element goes under the mode's container element, found with the blnMainNdOnly=True path,
        ' and is created in the rpData.NsActSrts namespace.
        Dim objMap As IXMLDOMElement = ActSortsGetNodeByCode(strCode, strMode)
        If objMap Is Nothing Then
            'add the new map element into the actsorts
            With rpU
                objMap = .InsertElm( _
                        ActSortsElem.selectSingleNode(ActSortsGetXPthByMode(strMode, True)), _
                        "act:" & IIf(strMode = "o", "operation", _
                               IIf(strMode = "a", "area", "")) _
                        , False, Nothing, _
                        rpData.NsActSrts, False _
                        )
            End With
            ' If the container is missing or the insert fails, the function exits and returns its
            ' default value, Nothing, and the changed flag stays unset.
            If objMap Is Nothing Then
                Exit Function
            End If
            'set basic attributes
            objMap.setAttribute("code", strCode)
            ' Every new map starts with the same fixed label and descr strings. Callers change
            ' them later through ActSortsSetByCode.
            objMap.setAttribute("label", "xxxxxx")
            objMap.setAttribute("descr", "yyyyyy")
            'set second property, if required
            If strName <> "" Then
                ' The optional extra attribute is written only when a name is given. This lets
                ' ActSortsSetByCode create a map and set one property in a single call.
                objMap.setAttribute(strName, strValue)
            End If
            'flag the change of actsorts
            mblnActSortsChgd = True
        End If
        Return objMap
    End Function

    '(Re)Sets the given property (strValue) of map element, e.g. adds the new property for existing map 
    Public Function ActSortsSetByCode( _
                        ByVal strCode As String, _
                        ByVal strMode As String, _
                        Optional ByVal strName As String = "", _
                        Optional ByVal strValue As String = "" _
                                               ) As IXMLDOMElement
        Dim objMap As IXMLDOMElement = ActSortsGetNodeByCode(strCode, strMode)
        If objMap Is Nothing Then
            'add the new map element into the actsorts
            objMap = ActSortsAdd(strCode, strMode, strName, strValue)
        Else
            ' A property whose value is unchanged is skipped without raising the flag. The
            ' comparison is case-insensitive under Option Compare Text.
            If rpU.GetAttribute(objMap, strName) = strValue Then
                Return objMap
            End If
            'set basic attributes
            objMap.setAttribute(strName, strValue)
            ' Setting an empty value deletes the attribute instead of keeping an empty one. So
            ' ActSortsSetByCode(code, mode, "x", "") is the way to drop a property from an
            ' existing map.
            If strValue = "" Then
                objMap.removeAttribute(strName)
            End If
        End If
        'flag the change of actsorts
        mblnActSortsChgd = True
        Return objMap
    End Function

    'Removes the actcort map with given code
    Public Sub ActSortsRemoveByCode(ByVal strCode As String, ByVal strMode As String)
        ' Deletes the map found for this code and mode. The changed flag is raised only if a
        ' matching map existed.
        Dim objMap As IXMLDOMElement = ActSortsGetNodeByCode(strCode, strMode)
        If Not (objMap Is Nothing) Then
            objMap.parentNode.removeChild(objMap)
            'flag the change of actsorts
            mblnActSortsChgd = True
        End If
    End Sub

    'Changes the actsorts map code
    Public Sub ActSortsChangeCode( _
                    ByVal strOrigCode As String, _
                    ByVal strNewCode As String, _
                    ByVal strMode As String _
                                         )
        ' Uses the same guards as StylesChangeName: an empty new code or a code equal to the old
        ' one (ignoring case) does nothing, and uniqueness of the new code is not checked.
        If strNewCode = "" Then
            Exit Sub
        End If
        If strNewCode = strOrigCode Then
            Exit Sub
        End If
        Dim objMap As IXMLDOMElement = ActSortsGetNodeByCode(strOrigCode, strMode)
        If Not (objMap Is Nothing) Then
            objMap.setAttribute("code", strNewCode)
            'flag the change of actsorts
            mblnActSortsChgd = True
        End If
    End Sub

    Public Function ActSortsGetValueByCode( _
                        ByVal strCode As String, _
                        ByVal strName As String, _
                        ByVal strMode As String _
                                              ) As String
        Return rpU.GetAttribute(ActSortsGetNodeByCode(strCode, strMode), strName)
    End Function

    ''' <summary>
    ''' Writes the actions-sortings document to the server path built from the basic server folder,
    ''' a "sh-transforms" subfolder and the configured file name. On failure, the document's error
    ''' is copied into mobjError for the caller to inspect. The changed flag is not cleared here.
    ''' </summary>
    Public Function ActSortsUpload() As Boolean
        Dim blnRet As Boolean = _
            mobjActSorts.SaveAs(rpSettings.AppSettings.BasicServerFoldersSrvName & "/sh-transforms/" & rpSettings.System_Renamed.FlSystemActnSorts)
        If Not blnRet Then
            Call mobjError.AdoptContent(mobjActSorts.RpError)
        End If
        Return blnRet
    End Function

    Public ReadOnly Property ActSortsChanged() As Boolean
        Get
            Return mblnActSortsChgd
        End Get
    End Property

    '''''''''''''''''''''''''''''''''''''''
    '   APPSETS DEV-BRANCH REL/VERSION INFO METHODS AND FUNCTIONS
    '''''''''''''''''''''''''''''''''''''''

    Private mobjDevBrchAllXml As New CdatXML
    Private mstrInstanceType As String = ""
    Private mobjXMLAppSets As DOMDocument60 = New DOMDocument60
    ''' <summary>
    ''' Collects errors adopted from the helper documents, as ActSortsUpload does, so callers can
    ''' read the reason for a False result.
    ''' </summary>
    Private mobjError As New CError

    ''' <summary>
    ''' Sets XPath as the query language and turns off asynchronous loading, so that loads on
    ''' mobjXMLAppSets finish before the next statement runs.
    ''' </summary>
    Public Sub New()
        mobjXMLAppSets.setProperty("SelectionLanguage", "XPath")
        mobjXMLAppSets.async = False
    End Sub

    Private Function MIGetRootElement( _
                         Optional ByVal blnSkipLoading As Boolean = False _
                                         ) As IXMLDOMElement
        Dim objRoot As IXMLDOMElement = Nothing

        ' A request to skip loading is honoured only when a meta-info document is already in
        ' memory, loaded and has a root element. In every other case the flag is forced off and
        ' the document is reloaded.
        If mobjInfoDom Is Nothing Then
            blnSkipLoading = False
        ElseIf mobjInfoDom.Loaded = False Then
            blnSkipLoading = False
        ElseIf mobjInfoDom.DocumentElement Is Nothing Then
            blnSkipLoading = False
        End If
        If blnSkipLoading = False Then
            ' A new document object replaces the cached one on each reload, so callers passing
            ' False always see the stored state.
            mobjInfoDom = New CdatXML
            With mobjInfoDom
                If Not .Load("syst-meta-info", "", "", 0, "", False, False) Then
                    ' If the meta-info document cannot be loaded, a new one is created with an
                    ' "app-meta-info" root and an empty "instances" child and saved at once. If
                    ' even creating it fails, the function returns Nothing.
                    If Not .SetAsNew("syst-meta-info", "", "", 0, "", False) Then
                        Exit Function
                    End If
                    objRoot = .AppendNewDocElement("app-meta-info")
                    With rpU
                        .InsertElm(objRoot, "instances", False, Nothing, "", False)
                    End With
                    If Not .Save("", "", "", 0, "", False) Then
                        ' A failed first save is reported to the user in a message box, but the
                        ' in-memory root is still returned, so work can go on against an unsaved
                        ' document.
                        MsgBox(mobjInfoDom.RpError.Description, , rpData.Caption)
                        Return objRoot
                    End If
                End If
            End With
        End If
        If objRoot Is Nothing Then
            objRoot = mobjInfoDom.DocumentElement
        End If
        Return objRoot
    End Function

    Private Function MIGetInstanceElement( _
                         Optional ByVal blnSkipLoading As Boolean = False _
                                                  ) As IXMLDOMElement
        Dim strInstName As String = rpSettings.AppSettings.BasicServerFoldersSrvInstcName
        Dim objInsts As IXMLDOMElement = Nothing
        Dim objInstance As IXMLDOMElement = Nothing

        MIGetInstanceElement = Nothing

        Try
            ' Any exception here, including a call on a Nothing root, is caught, and the function
            ' returns Nothing.
            objInsts = MIGetRootElement(blnSkipLoading).selectSingleNode("instances")
            If objInsts Is Nothing Then
                Exit Function
            End If
        Catch ex As Exception
            Exit Function
        End Try

        ' The instance name comes from the server folder settings. When it is empty, a fixed
        ' default instance name is used instead.
        If strInstName = "" Then
            strInstName = "alvaro"
        End If

        objInstance = objInsts.selectSingleNode("instance" & "[@name='" & strInstName & "']")
        ' A missing instance is created on demand, with a "versions" child set to the-last-int 0,
        ' an empty the-last-code and opened "false". The insertion is not saved here; it is
        ' written by the next meta-info save.
        If objInstance Is Nothing Then
            With rpU
                objInstance = .InsertElm(objInsts, "instance", False, Nothing, "", False)
            End With
            objInstance.setAttribute("name", strInstName)
            With rpU
                Dim objVersions As IXMLDOMElement = .InsertElm(objInstance, "versions", False, Nothing, "", False)
                Call MISetVersionsAttribs(objVersions, 0, "", False)
            End With
        End If
        Return objInstance
    End Function

    ''' <summary>
    ''' Writes all three version attributes together, so a newly created "versions" element starts
    ''' with a known value for each of them. The flag is stored as the text "true" or "false", which
    ''' MIGetLastVersionOpened and MIIsTheNewVersionCodeCorrect compare against.
    ''' </summary>
    Private Sub MISetVersionsAttribs(ByRef objVersionsElem As IXMLDOMElement, Optional ByVal lngTheLastInt As Long = 0, Optional ByVal strTheLastCode As String = "", Optional ByVal blnOopened As Boolean = False)
        If objVersionsElem Is Nothing Then
            Exit Sub
        End If
        With objVersionsElem
            .setAttribute("the-last-int", CStr(lngTheLastInt))
            .setAttribute("the-last-code", strTheLastCode)
            If blnOopened = True Then
                .setAttribute("opened", "true")
            Else
                .setAttribute("opened", "false")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Writes one attribute on the current instance's "versions" child. Passing blnSkipSaving=True
    ''' defers the save, so a caller can batch several writes and let only the last one save the
    ''' whole document.
    ''' </summary>
    Private Sub MISetVersionsStrValue( _
                        ByRef strName As String, _
                        ByRef strValue As String, _
                        Optional ByVal blnSkipLoading As Boolean = False, _
                        Optional ByVal blnSkipSaving As Boolean = False _
                                             )
        With rpU
            Call .SetChildNdAttr(MIGetInstanceElement(blnSkipLoading), "versions", strName, strValue, False)
        End With
        If blnSkipSaving = False Then
            Call mobjInfoDom.Save("", "", "", 0, "", False)
        End If
    End Sub

    Private Function MIGetVersionsStrValue( _
                         ByRef strName As String, _
                         Optional ByVal blnSkipLoading As Boolean = False _
                                              ) As String
        With rpU
            Return .GetChildNdAttr(MIGetInstanceElement(blnSkipLoading), "versions", strName)
        End With
    End Function

    ''' <summary>
    ''' This absolute path has no instance predicate, so queries built from it match the "versions"
    ''' elements of every instance, not only the current one.
    ''' </summary>
    Private mstrMIVersNdRef As String = "/app-meta-info/instances/instance/versions"

    Public Function MIGetVersionsNumValue( _
                         ByRef strName As String, _
                         Optional ByVal blnSkipLoading As Boolean = False _
                                          ) As Long
        With rpU
            ' Reads the attribute as text and converts it to a Long through rpU.ConvStrToLngLng,
            ' which is how the-last-int is compared numerically with new codes.
            Return .ConvStrToLngLng(.GetChildNdAttr(MIGetInstanceElement(blnSkipLoading), "versions", strName))
        End With
    End Function

    Public Function MIGetLastVersionCode() As String
        Return MIGetVersionsStrValue("the-last-code", True)
    End Function
    Public Function MIGetLastVersionOpened() As String
        Return MIGetVersionsStrValue("opened", True)
    End Function

    Public Function MIIsTheNewVersionCodeCorrect( _
                         ByVal strNewVersCode As String _
                                                ) As Boolean
        ' The first MIGetRootElement call reloads from storage. The later calls pass True to reuse
        ' that fresh document.
        Dim lngNewVersCode As Long
        MIIsTheNewVersionCodeCorrect = False
        If MIGetRootElement() Is Nothing Then
            Exit Function
        End If
        If Trim(strNewVersCode) = "" Then
            Exit Function
        End If
        Try
            ' Hyphens are stripped before converting to a number. For example, "1-02-03" becomes
            ' 10203 and is accepted, while "12-34" becomes 1234, which is below 10000 and
            ' rejected. Text that is not numeric throws, and the catch turns that into False.
            lngNewVersCode = CLng(strNewVersCode.Replace("-", ""))
            If lngNewVersCode < 10000 Then
                Exit Function
            End If
        Catch ex As Exception
            Exit Function
        End Try
        ' While a version is open, only the same number as the stored the-last-int is accepted, so
        ' the open version can be confirmed again but no other version can be started.
        If MIGetVersionsStrValue("opened", True) = "true" Then
            MIIsTheNewVersionCodeCorrect = ( _
                    MIGetVersionsNumValue("the-last-int", True) = lngNewVersCode _
                    )
        Else
            ' When no version is open, the new number must be greater than the-last-int of every
            ' instance. For example, with 10203 stored anywhere, 10204 passes and 10203 fails. A
            ' passing code opens the version: three writes are made, and only the last one saves.
            If MIGetRootElement(True).selectSingleNode( _
                    mstrMIVersNdRef & "[@the-last-int>=" & lngNewVersCode & "]" _
                    ) Is Nothing Then
                MISetVersionsStrValue("opened", "true", True, True)
                MISetVersionsStrValue("the-last-int", CStr(lngNewVersCode), True, True)
                MISetVersionsStrValue("the-last-code", strNewVersCode, True, False)
                MIIsTheNewVersionCodeCorrect = True
            End If
        End If
    End Function

    Public Function MICloseTheVersion() As Boolean
        ' Takes the version code from the configuration rather than from a parameter, using the
        ' same hyphen stripping as MIIsTheNewVersionCodeCorrect.
        Dim lngNewVersCode As Long = rpU.ConvStrToLngLng(rpSettings.ConfigVer.WholeVersCode.Replace("-", ""))
        MICloseTheVersion = False
        If MIGetRootElement() Is Nothing Then
            Exit Function
        End If
        If lngNewVersCode < 10000 Then
            Exit Function
        End If
        ' The-last-int and the-last-code only ever move upward. Closing an older version leaves
        ' the recorded latest version as it is, but still marks the version as closed.
        If MIGetVersionsNumValue("the-last-int", True) < lngNewVersCode Then
            MISetVersionsStrValue("the-last-int", CStr(lngNewVersCode), True, True)
            MISetVersionsStrValue("the-last-code", rpSettings.ConfigVer.WholeVersCode, True, True)
        End If
        ' This is the only write in the sequence that saves, so the two deferred writes above are
        ' stored together with the closed flag.
        MISetVersionsStrValue("opened", "false", True)
        MICloseTheVersion = True
    End Function

    Public Function MIGetTheBigestVersionCode() As String
        Dim objMaxVers As IXMLDOMElement = Nothing
        Dim objVersion As IXMLDOMElement
        Dim lngTheLastLast As Long = 0
        MIGetTheBigestVersionCode = ""
        If MIGetRootElement() Is Nothing Then
            Exit Function
        End If
        ' Finds the maximum by stepping up through the instances: each pass takes the first
        ' "versions" element whose the-last-int is greater than the best found so far. For
        ' example, with 10100, 10300 and 10200 in document order, the passes pick 10100, then
        ' 10300, then find nothing. The code of the 10300 entry is returned.
        Do
            objVersion = MIGetRootElement(True).selectSingleNode(mstrMIVersNdRef & "[@the-last-int>" & lngTheLastLast & "][1]")
            If Not (objVersion Is Nothing) Then
                With rpU
                    lngTheLastLast = .ConvAttrToLngLng(objVersion, "the-last-int")
                    objMaxVers = objVersion
                End With
            End If
        Loop Until objVersion Is Nothing
        With rpU
            MIGetTheBigestVersionCode = .GetAttribute(objMaxVers, "the-last-code")
        End With
    End Function

    ''' <summary>
    ''' Default XML layout for the intranet settings. Server references and the add-on id are empty,
    ''' while save folder names, attachment and password switches, layout figures and label lines
    ''' are preset.
    ''' </summary>
    Private mstrIntraSettsXML As String = "<intra-settings>" & _
                                             "<url-refs>" & _
                                                "<server intranet='' internet='' uri=''/>" & _
                                             "</url-refs>" & _
                                             "<file-refs>" & _
                                                "<server files-root='' import-folder=''/>" & _
                                             "</file-refs>" & _
                                             "<other-refs user-saves='user-saves' public-saves='public-saves' main-addon-id=''/>" & _
                                             "<special>" & _
                                                "<attachs allow-file-system='no'/>" & _
                                                "<password allow-change='yes'/>" & _
                                             "</special>" & _
                                             "<grafics>" & _
                                                "<g-01 movemCharsA='5,10,20,30,45,60,70,80,90,95,99,97' closeCharsBh='90,70,50,10,10,10,60,100,90,5' closeCharsBw='100,100,100,100,60,5,4,3,3,3' movemCharsC='90,80,70,60,50,60,70,80,90,95,99,97' stripPgWidth='8' panelsWidth='150' pagePadding='3' collarPadding='3' panelIconSize='48' topRestHght='15' connerImgRel='-3' restPaperHeight='30' toolsHeight='85' toolsHeightDoc='125' panelTopMargin='2' pItemTopMargin='1' panelBottomMargin='1' panelTopPadd='1' panelBottmPadd='5' panelSidePadd='2' xgetNumbOfItems='20' xgetLeftMargin='6' xgetTopMargin='6' xgetTileSize='25' xgetFindDivLeft='30' xgetFindDivTop='15' xgetsDivTop='70' xgetsDivLeft='20' frmInputFontSize='13'/>" & _
                                             "</grafics>" & _
                                             "<docs>" & _
                                                "<x_settings id='0'/>" & _
                                             "</docs>" & _
                                             "<company>" & _
                                                "<label><line-1 normal='Information system' bold=''/><line-2 normal='for ' bold='ABC a.s.'/></label>" & _
                                             "</company>" & _
                                             "</intra-settings>"


End Class
