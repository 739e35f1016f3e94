' Builds service-node trees that mirror a design's area, content and element structure, looks up
' and renders help for a property, and wraps the data object's load, save, append, close and
' remove operations on the set of XDS files. Most wrappers call one mobjDat method; on failure
' they call AdoptDatError and return False, and on success they return True and often move
' mobjDisplElm or open a node with NvgOpenElem. HlpGetPropHelpNode stores a help path in
' mstrHlpRef, so HlpLastPropHelpRef is only meaningful after that call.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Scripting
Imports MSXML2

Partial Friend Class CblvDesignXDS

    ''' <summary>
    ''' Recursive: copies objByElem as a new child of objIntoElem, then repeats for its qualifying
    ''' children. If a nested call returns Nothing, it does not detach its own node, because
    ''' blnRecursion is True. The top-level call then removes its node from objIntoElem, which drops
    ''' the whole partial subtree at once, and returns Nothing.
    ''' </summary>
    Private Function EdtCreateOneServiceNode(ByRef objByElem As IXMLDOMElement, ByRef objIntoElem As IXMLDOMElement,
                                             Optional ByVal strName As String = "", Optional ByVal blnRecursion As Boolean = False, Optional ByVal strParRef As String = "") As IXMLDOMElement

        Dim objOneServiceElem As IXMLDOMElement
        Dim objOperElem As IXMLDOMElement
        Dim objSubsElem As IXMLDOMElement
        Dim strTakeFromValue As String

        EdtCreateOneServiceNode = Nothing

        If (objByElem Is Nothing) Or (objIntoElem Is Nothing) Then Exit Function

        ' A "content" element is written as "area", so callers always see area/element names in
        ' the built tree.
        objOneServiceElem = rpU.InsertElm(objIntoElem, IIf(objByElem.nodeName = "content", "area", objByElem.nodeName), False, Nothing, "", False)
        With objOneServiceElem
            If strName = "" Then strName = mobjSpecFuns.PrepareName(objByElem, True, False, False, 3)
            If strName <> "" Then .setAttribute("name", strName)
            ' Nested calls build take-from from the parent's value rather than the document. For
            ' example, a parent value "S/a" and a name "b" give "S/a/b".
            If strParRef = "" Then
                strTakeFromValue = rXdU.GetSegmentReferenceInDocument(objByElem)
            Else
                strTakeFromValue = strParRef & "/" & strName
            End If
            ' The reference is still computed for "content" and passed down to its children,
            ' though the content node itself gets no take-from attribute.
            If objByElem.nodeName <> "content" Then
                rpU.SetNoneEmptyAttribute(objOneServiceElem, "take-from", strTakeFromValue, False, False)
            End If
            ' Appending ":" guarantees the cut finds a colon, so a source with no colon is taken
            ' whole. For example, "Foreign:x" gives "foreign" and "initial" gives "initial", both
            ' marking inherit-structure.
            Select Case Trim(rpU.SubstrBefore(LCase(rpU.GetAttribute(objByElem, "source")) & ":", ":"))
                Case "foreign", "initial"
                    .setAttribute("inherit-structure", "true")
            End Select

            If objByElem.nodeName = "area" And rpU.GetAttribute(objByElem, "based-on") <> "" Then
                .setAttribute("based-on", objByElem.getAttribute("based-on"))
            End If
        End With


        ' Only areas and content descend; elements stay leaves. Children flagged discarted='true'
        ' or matching the settings condition are skipped, as are children that are neither area
        ' nor element.
        If objByElem.nodeName = "area" Or objByElem.nodeName = "content" Then
            For Each objSubsElem In _
                    objByElem.selectNodes("*[not(@discarted[.='true'] or " &
                                              rpSettings.AppSettings.BasicCustomerInstanceOnlyForCondition(False) &
                                              ") and (name()='area' or name()='element')]")
                If EdtCreateOneServiceNode(objSubsElem, objOneServiceElem, , True, strTakeFromValue) Is Nothing Then
                    If Not blnRecursion Then
                        With objIntoElem
                            .removeChild(objOneServiceElem)
                        End With
                    End If
                    objOneServiceElem = Nothing
                    Exit For
                End If
            Next
        End If

        EdtCreateOneServiceNode = objOneServiceElem

    End Function

    ''' <summary>
    ''' An empty name exits before mstrHlpRef is reset, so the previous help reference survives. The
    ''' name is placed inside single quotes in the XPath.
    ''' </summary>
    Public Function HlpGetPropHelpNode(ByRef strPropName As String) As IXMLDOMElement
        Dim objElm As IXMLDOMElement

        If strPropName = "" Then Exit Function
        HlpGetPropHelpNode = mobjDat.GetHelpNode("/*/book/chapter[@name='segments-and-properties' or @name='substructures-and-properties']/article/section[@name='" & strPropName & "']")
        mstrHlpRef = ""
        If HlpGetPropHelpNode Is Nothing Then Exit Function
        objElm = HlpGetPropHelpNode
        ' Walks up through ancestors that carry a name attribute, prepending each. For example,
        ' section "p" under article "x" under an unnamed node gives "/x/p". The walk stops at the
        ' first unnamed ancestor.
        Do While Not (objElm.getAttributeNode("name") Is Nothing)
            mstrHlpRef = "/" & objElm.getAttribute("name") & mstrHlpRef
            ' The document node is not an element, so the walk must stop before stepping onto it.
            If objElm.parentNode.nodeType = DOMNodeType.NODE_DOCUMENT Then Exit Do
            objElm = objElm.parentNode
        Loop
    End Function

    Public ReadOnly Property HlpLastPropHelpRef() As String
        Get
            Return mstrHlpRef
        End Get
    End Property

    Public Function HlpGetPropHelpHtml(ByRef strPropName As String) As String
        Dim objElem As IXMLDOMElement

        objElem = HlpGetPropHelpNode(strPropName)
        If objElem Is Nothing Then
            ' When mstrErr is still empty after adopting the data error, nothing failed, and the
            ' fixed heading is returned in place of an error paragraph.
            AdoptDatError()
            If mstrErr = "" Then
                HlpGetPropHelpHtml = "<H3>Nebyla zvolena vlastnost pro nápovědu</H3>"
            Else
                HlpGetPropHelpHtml = "<P>" & mstrErr & "</P>"
            End If
            Exit Function
        End If

        ' Renders the help section through the data object's help stylesheet.
        HlpGetPropHelpHtml = rpTransfer.TransformElem(objElem, mobjDat.HelpStyleDom)

    End Function

    Public Sub XdsSetStartContent()
        Dim objNodeLst As IXMLDOMNodeList
        Dim objOneNd As IXMLDOMElement
        Dim strLoadFile As String


        If Not mobjDat.LoadDraftFile() Then
            ' nedovedeme načíst původní nastavení -> nazačínáme s novým sdtem
            mobjDat.SetAsNew()
            strLoadFile = ""
            ' With no draft, the main input file named in the version configuration is loaded, and
            ' its first XDS child is opened.
            With rpSettings.ConfigVerLbo
                If .Load("", "", True) Then
                    strLoadFile = rpU.GetChildNdText(rpSettings.ConfigVerLbo.CreationInputsXDS, "main")
                    If strLoadFile <> "" Then
                        With mobjDat
                            If .LoadSingleXDS(strLoadFile, False) Then
                                NvgOpenElem(.SelectSingleNode("/*/XDS[1]/*[1]", False), "")
                            End If
                        End With
                    End If
                End If
            End With
        Else
            ' A pending reference from the main form takes priority. If it resolves to nothing,
            ' the document root is displayed.
            If frmMain.RefToDsgShow <> "" Then
                NvgSelectViewByCompletingXdsRef(frmMain.RefToDsgShow, False)
                If mobjDisplElm Is Nothing Then mobjDisplElm = mobjDat.DocumentElement
            Else
                mobjDisplElm = NvgActualDefElm
            End If
        End If

        ' Runs on both the draft and the fresh path, so no element with a pseudo attribute remains
        ' in the loaded set before the displayed node is checked.
        objNodeLst = mobjDat.SelectNodes("//*[@pseudo]", False)
        For Each objOneNd In objNodeLst
            objOneNd.parentNode.removeChild(objOneNd)
        Next objOneNd

        CheckDisplNd()

    End Sub
    ''' <summary>
    ''' Returns False for an empty or missing source. When a set is loaded, it is first saved as a
    ''' backup draft, and a failed save stops the restore.
    ''' </summary>
    Public Function RestoreBackupSet(ByVal strFromDestin As String) As Boolean
        If strFromDestin = "" Then Exit Function
        If rpU.MyDir(strFromDestin, FileAttribute.Normal) = "" Then Exit Function

        If Not (mobjDat.DocumentElement Is Nothing) _
           Then If Not mobjDat.SaveXDSSetDraft(True, False) _
                Then Exit Function
        If Not mobjDat.RestoreBackupSet(strFromDestin) Then Exit Function
        Return True

    End Function
    Public Function XdsEstablishNewSet() As Boolean
        ' A loaded set has its changed files saved first, and a failed save aborts before the set
        ' is replaced.
        If mobjDat.LoadCount > 0 Then If Not XdsSaveAll(True) Then Exit Function
        If Not mobjDat.SetAsNew() Then
            MsgBox(rpLang("CblvDesignXDS", 4, 2, 1, False, "", False) & vbNewLine & _
                   mobjDat.RpError, MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            mobjDisplElm = mobjDat.DocumentElement
            Return True
        End If

    End Function

    ''' <summary>
    ''' Only a failure on the main input aborts. Each failed additional file is reported by its
    ''' 1-based position, loading continues, and the function still returns True.
    ''' </summary>
    Public Function XdsOpenNewSet() As Boolean
        Dim intI As Short

        If Not frmMain.SetXDSInputs Then Exit Function
        If mobjDat.LoadCount > 0 _
            Then If Not XdsCloseSet() Then Exit Function

        If Not mobjDat.LoadSingleXDS(rpSettings.ConfigVer.CreationInputsXDSMain, False) Then
            MsgBox(rpLang("CblvDesignXDS", 4, 3, 1, False, "", False) & rpSettings.ConfigVer.CreationInputsXDSMain & rpLang("CblvDesignXDS", 4, 3, 2, False, "", False) & vbNewLine & _
                   mobjDat.RpError, MsgBoxStyle.OkOnly, rpData.Caption)
        Else
            For intI = 0 To rpSettings.ConfigVer.CreationInputsXDSAdditionalCount - 1
                With rpSettings.ConfigVer.CreationInputsXDSAdditionalList(intI)
                    If Not mobjDat.LoadSingleXDS((.text), False) _
                        Then MsgBox(rpLang("CblvDesignXDS", 4, 4, 1, False, "", False) & intI + 1 & rpLang("CblvDesignXDS", 4, 4, 2, False, "", False) & rpSettings.ConfigVer.CreationInputsXDSMain & rpLang("CblvDesignXDS", 4, 4, 3, False, "", False) & vbNewLine & _
                       mobjDat.RpError, MsgBoxStyle.OkOnly, rpData.Caption)
                End With
            Next intI

            mobjDisplElm = mobjDat.DocumentElement
            Return True
        End If


    End Function

    ''' <summary>
    ''' blnNotShow suppresses navigation to the new XDS, but success still returns True.
    ''' </summary>
    Public Function XdsAppendNewSingle(Optional ByVal strInitDestinForSavig As String = "", Optional ByRef blnNotShow As Boolean = False) As Boolean
        Dim objNewElmXds As IXMLDOMElement
        objNewElmXds = mobjDat.AppendNewSingleXDS(strInitDestinForSavig)
        If objNewElmXds Is Nothing Then
            AdoptDatError()
        Else
            If Not blnNotShow Then NvgOpenElem(objNewElmXds, "")
            Return True
        End If
    End Function
    ''' <summary>
    ''' Same pattern as XdsAppendNewSingle, for an action element.
    ''' </summary>
    Public Function XdsAppendNewSingleAction(Optional ByVal strInitDestinForSavig As String = "", Optional ByRef blnNotShow As Boolean = False) As Boolean
        Dim objNewElmAction As IXMLDOMElement
        objNewElmAction = mobjDat.AppendNewSingleAction(strInitDestinForSavig)
        If objNewElmAction Is Nothing Then
            AdoptDatError()
        Else
            If Not blnNotShow Then NvgOpenElem(objNewElmAction, "")
            Return True
        End If
    End Function


    ''' <summary>
    ''' The draft file must be removed before the set is reset; if removal fails, the loaded set
    ''' stays as it is.
    ''' </summary>
    Public Function XdsCloseSet() As Boolean

        If Not mobjDat.RemoveDraftFile() Then
            AdoptDatError()
        Else
            mobjDat.SetAsNew()
            mobjDisplElm = mobjDat.DocumentElement
            Return True
        End If

    End Function

    Public Function XdsSaveAll(Optional ByRef blnOnlyChanged As Boolean = False, Optional ByRef blnAskForPathIfNeed As Boolean = False) As Boolean

        If Not mobjDat.SaveAllXDS(blnOnlyChanged, False, blnAskForPathIfNeed) Then
            AdoptDatError()
        Else
            Return True
        End If

    End Function

    Public Function XdsSaveSingle(ByRef objXdsRootElm As IXMLDOMElement) As Boolean

        If Not mobjDat.SaveSingleXDS(objXdsRootElm, "", False) Then
            AdoptDatError()
        Else
            Return True
        End If

    End Function

    Public Function XdsGetActualFileName() As String
        ' Uses the destination of the nearest ancestor-or-self that is an XDS, or an action with a
        ' destination, and returns element 1 of RemoveFileName's result.
        XdsGetActualFileName = rpU.RemoveFileName(rpU.GetAttribute(mobjDisplElm.selectSingleNode("ancestor-or-self::*[name()='XDS' or (name()='action' and @destination)]"), "destination"), True)(1)
    End Function
    Public Function XdsSaveActual(Optional ByRef strAsDestin As String = "") As Boolean
        ' Saves the XDS or action directly under designer-set that contains the displayed element,
        ' under strAsDestin when one is given.
        If Not mobjDat.SaveSingleXDS(mobjDisplElm.selectSingleNode("ancestor-or-self::*[(name()='XDS' or name()='action') and parent::designer-set]"), strAsDestin, True) Then
            AdoptDatError()
        Else
            Return True
        End If
    End Function

    Public Function XdsSaveDraftSet(Optional ByVal blnAsBackUp As Boolean = False, Optional blnForceSave As Boolean = False) As Boolean
        ' In backup mode a failed save is neither reported nor treated as failure, so True is
        ' returned either way.
        If Not mobjDat.SaveXDSSetDraft(blnAsBackUp, blnForceSave) And Not blnAsBackUp Then
            AdoptDatError()
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' On success, LastXdsElem is opened unless blnNotShow is set.
    ''' </summary>
    Public Function XdsLoadSingle(ByRef strDestin As String, Optional ByRef blnNotShow As Boolean = False, Optional ByRef blnReload As Boolean = False) As Boolean
        If Not mobjDat.LoadSingleXDS(strDestin, blnReload) Then
            AdoptDatError()
        Else
            XdsLoadSingle = True
            If Not blnNotShow Then NvgOpenElem(mobjDat.LastXdsElem, "")
        End If
    End Function

    Public Function XdsLoadDraftFile() As Boolean
        If Not mobjDat.LoadDraftFile() Then
            AdoptDatError()
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' With no element given, the XDS owning the displayed element is removed. A passed reference
    ''' variable is overwritten with it, since it is ByRef.
    ''' </summary>
    Private Function XdsRemoveFromSet(Optional ByRef objXdsElm As IXMLDOMElement = Nothing) As Boolean
        If objXdsElm Is Nothing Then objXdsElm = mobjDat.GetOwnerXdsElm(mobjDisplElm)
        ' Only files marked "changed" ask for confirmation. Yes removes the file without saving,
        ' while No and Cancel keep it and return False.
        If rpU.GetAttribute(objXdsElm, "changed") = "true" Then
            Select Case MsgBox(rpLang("CblvDesignXDS", 4, 5, 1, False, "", False), MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Cancel, MsgBoxResult.No
                    Exit Function
            End Select
        End If
        If Not mobjDat.RemoveSingleXDS(objXdsElm) Then
            AdoptDatError()
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' Returns the data object's change report unchanged.
    ''' </summary>
    Public Function XdsCheckSingleFileChanges() As String
        Return mobjDat.CheckSingleXdsFileChanges()
    End Function

End Class
