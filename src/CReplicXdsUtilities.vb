' Helper routines over XDS definition XML held in MSXML DOM objects. They locate DocumentDef,
' AreaDef and InterfaceDef nodes by name, turn segment positions into slash references or XPath
' strings and back, read and write language-specific properties, resolve mapp-to-app nodes and
' external namespaces, and parse compact type codes. The routines at the end copy whole
' definitions between two XDS documents, driven by configured change lists, a clone history and a
' dialog. Shared state is the error text in mstrError, read through sError after a failing call,
' and the two name lists that SelectClonedMergeDocsByHistory consumes. Option Compare Text makes
' every = and Select Case string test here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.ControlChars
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.Information
Imports System

Friend Class CReplicXdsUtilities

    ''' <summary>
    ''' Error text for the caller, read through sError. AdoptCompositeValue clears it on entry. The
    ''' composite, document-moving and history-loading methods set it on failure. All other methods
    ''' leave it as it is, so it can still hold the message from an earlier call.
    ''' </summary>
    Private mstrError                 As String
    ''' <summary>
    ''' XPath to every DocumentDef in every Definition_Group. There is no idx or name predicate,
    ''' unlike the lookups in SelectFinalSegment. It is published through XdsFinalDocRef.
    ''' </summary>
    Private Const XDS_FINAL_DEFS_REF As String = "/XDS/Final_Definitions/Definition_Group/DocumentDef"
    ''' <summary>
    ''' Names of document definitions to delete from the merge XDS in
    ''' SelectClonedMergeDocsByHistory. It is sized and filled only through SetToRemoveListSize and
    ''' SetToRemoveItem.
    ''' </summary>
    Private mstrToRemoveArr() As String
    ''' <summary>
    ''' Names of document definitions to bring into the merge XDS, and into the history files, in
    ''' SelectClonedMergeDocsByHistory. It is sized and filled through SetToAddListSize and
    ''' SetToAddItem.
    ''' </summary>
    Private mstrToAddArr() As String


    ''' <summary>
    ''' Both lists start as zero-length arrays, so UBound returns -1. The "nothing to add or remove"
    ''' checks in SelectClonedMergeDocsByHistory therefore work even if no setter was ever called.
    ''' </summary>
    Sub New()
        mstrError = ""
        ReDim mstrToRemoveArr(-1)
        ReDim mstrToAddArr(-1)
    End Sub
    ''' <summary>
    ''' Writes the attribute on any segment except a node named text, in any letter case because of
    ''' Option Compare Text. A Nothing element is ignored without error.
    ''' </summary>
    Public Sub SetNonTextSegmAttr(ByRef objSegmElm As MSXML2.IXMLDOMElement, ByRef strName As String, ByRef strValue As String)
        If Not objSegmElm Is Nothing Then
            If objSegmElm.nodeName <> "text" Then
                objSegmElm.setAttribute(strName, strValue)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Extracts the bare icon file name from an icon property. With the colorable prefix, the text
    ''' after the prefix's colon is taken and cut at any further colon, so "colorable:arrow:red"
    ''' gives "arrow". Without the prefix, everything after the first colon is kept, so
    ''' "set:arrow.png" gives "arrow.png". A value with no colon is returned unchanged.
    ''' </summary>
    Public Function IconName(ByVal strPropColorableIconName As String) As String
        If rpU.StartsWith(strPropColorableIconName, "colorable:") Then
            IconName = rpU.SubstrAfter(strPropColorableIconName, ":")
            If InStr(IconName, ":") > 0 Then IconName = rpU.SubstrBefore(IconName, ":")
        Else
            If InStr(strPropColorableIconName, ":") > 0 Then
                IconName = rpU.SubstrAfter(strPropColorableIconName, ":")
            Else
                IconName = strPropColorableIconName
            End If
        End If

    End Function
    ''' <summary>
    ''' Forces the extension that matches the icon kind: svg for colorable values and png for all
    ''' others. For example, "colorable:arrow" gives "arrow.svg", "arrow.gif" gives "arrow.png", and
    ''' "arrow.png" is kept as it is. The Case match is case-insensitive, so "ARROW.PNG" also stays
    ''' unchanged.
    ''' </summary>
    Public Function IconNameColorable(ByVal strPropColorableIconName As String) As String
        Dim strColorableExt As String = CStr(IIf(rpU.StartsWith(strPropColorableIconName, "colorable:"), "svg", "png"))
        Dim strIconName As String = IconName(strPropColorableIconName)
        Dim strIconNameExt As String = rpU.SubstrAfterLast(strIconName, ".")
        Select Case strIconNameExt
            Case strColorableExt
                IconNameColorable = strIconName
            Case ""
                IconNameColorable = strIconName & "." & strColorableExt
            Case Else
                IconNameColorable = rpU.SubstrBeforeLast(strIconName, ".") & "." & strColorableExt
        End Select
    End Function
    ''' <summary>
    ''' Merges the same-named composite attribute from objFromElm into objToElm while keeping the
    ''' target's values for the protected parts. It returns False only when the merge produced
    ''' nothing and also recorded an error.
    ''' </summary>
    Public Function AdoptAttributeWithPartsProtection(ByRef strAttrName As String _
                                                    , ByRef objFromElm As MSXML2.IXMLDOMElement _
                                                    , ByRef objToElm As MSXML2.IXMLDOMElement _
                                                    , ByRef strProtectParts As String _
                                                     ) As Boolean

        Dim strAdoptedValue As String = AdoptCompositeValue(strAttrName _
                                                            , rpU.GetAttribute(objFromElm, strAttrName) _
                                                            , rpU.GetAttribute(objToElm, strAttrName) _
                                                            , strProtectParts)
        ' An empty result without an error is a normal outcome, for example when the source
        ' attribute is empty. In that case the target attribute is still written, as an empty
        ' string.
        If strAdoptedValue = "" And mstrError <> "" Then
            AdoptAttributeWithPartsProtection = False
        Else
            objToElm.setAttribute(strAttrName, strAdoptedValue)
            AdoptAttributeWithPartsProtection = True
        End If

    End Function
    ''' <summary>
    ''' Produces the source composite value, except that each protected part which has a non-empty
    ''' value in the target keeps the target's value. If the target value is blank, the protect list
    ''' is blank or the property name is empty, the source text is returned untouched. A parse
    ''' failure of either side copies the parser's description into mstrError and returns "".
    ''' </summary>
    Public Function AdoptCompositeValue(ByRef strPropName As String _
                                                    , ByRef strSourceParts As String _
                                                    , ByRef strTargetParts As String _
                                                    , ByRef strProtect As String _
                                        ) As String
        Dim objFromComp As New CblvCompositeProperty
        Dim objIntoComp As New CblvCompositeProperty


        AdoptCompositeValue = ""
        mstrError = ""
        If Trim(strTargetParts) = "" _
            Or Trim(strProtect) = "" _
            Or strPropName = "" _
        Then
            AdoptCompositeValue = strSourceParts
        Else
            If Not objFromComp.ReadContent(strPropName _
                                         , strSourceParts _
                                         ) _
            Then
                ' The description is kept in mstrError and the component's error number is zeroed.
                ' The failure then surfaces only through this class's sError.
                mstrError = objFromComp.RpError.Description
                objFromComp.RpError.Number = 0
            ElseIf Not objIntoComp.ReadContent(strPropName _
                                             , strTargetParts _
                                                    ) _
            Then
                mstrError = objIntoComp.RpError.Description
                objIntoComp.RpError.Number = 0
            Else
                Dim lngIdx As Long
                Dim strValue As String
                ' The protect list is comma-separated and is not trimmed, so "a, b" looks up the
                ' part " b". For "a,b", the target's part a and part b overwrite the source's
                ' parts only when they are non-empty. An empty target part leaves the source value
                ' in place.
                For lngIdx = 0 To UBound(Split(strProtect, ","))
                    strValue = objIntoComp.GetPartValue(Split(strProtect, ",")(lngIdx))
                    If strValue <> "" Then _
                        Call objFromComp.SetPartValue(Split(strProtect, ",")(lngIdx), strValue)
                Next
                ' The result is the source composite re-serialized after the overrides. Source
                ' parts that are not protected pass through as parsed.
                AdoptCompositeValue = objFromComp.ComposeContent()
            End If
        End If
    End Function

    ''' <summary>
    ''' Finds a DocumentDef by its name child inside a group whose idx equals the first character of
    ''' the name, or in a group that has no non-empty idx. For example, "Order" is looked for under
    ''' idx='O'. strAddRef is appended to reach a sub-node, such as "/label". XPath matching is
    ''' case-sensitive, unlike the VB comparisons in this class.
    ''' </summary>
    Public Function SelectFinalSegment(ByRef objRefElem As MSXML2.IXMLDOMElement, ByRef strDocName As String _
                                       , Optional ByRef strAddRef As String = "" _
                                      ) As MSXML2.IXMLDOMElement
        SelectFinalSegment = objRefElem.selectSingleNode("/XDS/Final_Definitions/Definition_Group[@idx='" & Left(strDocName, 1) & "' or not(@idx[.!=''])]/DocumentDef[name='" & strDocName & "']" & strAddRef)
    End Function
    Public Function SelectFinalSegmentList(ByRef objRefElem As MSXML2.IXMLDOMElement _
                                           , ByRef strDocName As String _
                                           , Optional ByRef strAddRef As String = "" _
                                      ) As MSXML2.IXMLDOMNodeList
        SelectFinalSegmentList = objRefElem.selectNodes("/XDS/Final_Definitions/Definition_Group[@idx='" & Left(strDocName, 1) & "' or not(@idx)]/DocumentDef[name='" & strDocName & "']" & strAddRef)
    End Function

    ''' <summary>
    ''' Rewrites a pseudo definition list into a short parameter list. Entries are split on ";".
    ''' Each key is the lower-cased, trimmed text before ":", and "of" entries are dropped. Every
    ''' other entry becomes the key's first letter, a colon and the untrimmed text after the colon.
    ''' For example, "string:abc; of:Doc; number:5" gives "s:abc;n:5".
    ''' </summary>
    Public Function ConvertPseudoToParamList(ByRef strPseudo As String) As String
        Dim strResultArr() As String = {}
        Dim strPseudoArr() As String
        Dim strValue As String
        Dim strElemArr() As String
        Dim i As Short
        Dim blnNonEmptyContent As Boolean

        ConvertPseudoToParamList = ""
        If strPseudo = "" Then Exit Function
        strPseudoArr = Split(strPseudo, ";")
        For i = 0 To UBound(strPseudoArr)
            strValue = Trim(LCase(rpU.SubstrBefore(strPseudoArr(i), ":")))
            If strValue <> "of" Then
                Call rpU.AddStringToArray(strResultArr, Left(strValue, 1) & ":" & rpU.SubstrAfter(strPseudoArr(i), ":"))
                blnNonEmptyContent = True
            End If
        Next i

        ' The result stays "" when the input held only "of" entries. The flag, not the array size,
        ' decides this.
        If blnNonEmptyContent Then ConvertPseudoToParamList = Join(strResultArr, ";")

    End Function
    ''' <summary>
    ''' Reports whether any ";"-separated entry has the key "of", compared trimmed and lower-cased.
    ''' For example, "string:x;of:Customer" gives True. Empty input gives False.
    ''' </summary>
    Public Function IsItBoundPseudoType(ByRef strPseudo As String) As Boolean

        Dim strPseudoArr() As String
        Dim i As Short

        If strPseudo = "" Then Exit Function

        strPseudoArr = Split(strPseudo, ";")
        For i = 0 To UBound(strPseudoArr)
            If Trim(LCase(rpU.SubstrBefore(strPseudoArr(i), ":"))) = "of" Then
                IsItBoundPseudoType = True
                Exit For
            End If
        Next i

    End Function
    ''' <summary>
    ''' True when some entry's key starts with st, da, ti, bo or nu, taken from the first two
    ''' letters of the lower-cased key. For example, "string:x" or "number:2" qualifies, but
    ''' "of:Doc" does not. Entries with an empty key are passed over.
    ''' </summary>
    Public Function IsThereAPseudoParam(ByRef strPseudo As String) As Boolean

        Dim strPseudoArr() As String
        Dim i As Short
        Dim strPart  As String

        If strPseudo = "" Then Exit Function

        strPseudoArr = Split(strPseudo, ";")
        For i = 0 To UBound(strPseudoArr)
            strPart = Left(Trim(LCase(rpU.SubstrBefore(strPseudoArr(i), ":"))), 2)
            If strPart = "" Then
            ElseIf strPart = "st" Or strPart = "da" Or strPart = "ti" Or strPart = "bo" Or strPart = "nu" Then
                IsThereAPseudoParam = True
                Exit For
            End If
        Next i
    End Function
    ''' <summary>
    ''' Puts a DocumentDef into the Definition_Group whose idx is the first character of its name,
    ''' creating that group under Final_Definitions when none exists. It returns the inserted node,
    ''' or Nothing when an input is Nothing or no group could be created.
    ''' </summary>
    Public Function InsertNewDocByIdx(ByRef objIntoXdsDom As MSXML2.DOMDocument60, ByRef objDocDefElm As MSXML2.IXMLDOMElement, Optional ByRef blnDoClon As Boolean = False) As MSXML2.IXMLDOMElement
        Dim objPrepostGroupElm As MSXML2.IXMLDOMElement
        Dim strIdx  As String
        '
        InsertNewDocByIdx = Nothing
        If objDocDefElm Is Nothing Or objIntoXdsDom Is Nothing Then GoTo labExit
        strIdx = Left(rpU.GetChildNdText(objDocDefElm, "name"), 1)
        ' A definition without a name goes to the group that has no idx attribute. A group created
        ' on this path still receives idx="", which the not(@idx) lookup does not match.
        If strIdx = "" Then
            objPrepostGroupElm = objIntoXdsDom.selectSingleNode("/XDS/Final_Definitions/Definition_Group[not(@idx)]")
        Else
            objPrepostGroupElm = objIntoXdsDom.selectSingleNode("/XDS/Final_Definitions/Definition_Group[@idx='" & strIdx & "']")
        End If
        If objPrepostGroupElm Is Nothing Then
            objPrepostGroupElm = rpU.InsertElm(objIntoXdsDom.selectSingleNode("/XDS/Final_Definitions"), "Definition_Group")
            If objPrepostGroupElm Is Nothing Then GoTo labExit
            objPrepostGroupElm.setAttribute("idx", strIdx)
        End If
        If blnDoClon Then
            ' With blnDoClon the original stays where it was and a deep copy is inserted.
            ' Otherwise the passed node itself is appended, which takes it out of its current
            ' parent.
            InsertNewDocByIdx = objPrepostGroupElm.appendChild(objDocDefElm.cloneNode(True))
        Else
            InsertNewDocByIdx = objPrepostGroupElm.appendChild(objDocDefElm)
        End If
        ' The only-for marking is applied to the inserted node, which is the copy when cloning,
        ' not to the node that was passed in.
        Call rpU.MarkingOnlyFor(InsertNewDocByIdx, False)
labExit:
    End Function

    Public Function SetSKeyConditionByXSourceWay(ByRef objAnyXdsElement As MSXML2.IXMLDOMElement _
                                                 , ByRef strXSourceWay As String _
                                                 , ByVal strSimpleRef As String _
                                                 , Optional ByVal strOptionalValidationBySpecifId As String = "" _
                                                 , Optional ByVal strSKeyParamName As String = "skey" _
                                                ) As String
        Const SKEY_COND As String = "[@skey=$skey or $skey='']"

        SetSKeyConditionByXSourceWay = strSimpleRef
        If strSKeyParamName = "" Then Exit Function
        If strSimpleRef = "" Then GoTo labExit
        Dim objLastBranchElm As MSXML2.IXMLDOMElement
        Dim strParts() As String
        Dim lngIdx As Long

        Try
            objLastBranchElm = objAnyXdsElement.selectSingleNode(strXSourceWay)
        Catch ex As Exception
            GoTo labExit
        End Try

        strParts = Split(strSimpleRef, "/")

        ' The walk stops without change at the first step that is not a plain name, or whose name
        ' differs from the current branch element's name. For example, with ref "orders/lines",
        ' where the selected node is "lines" and its parent "orders" has repeat="user", the result
        ' is "orders[@skey=$skey or $skey='']/lines".
        For lngIdx = UBound(strParts) To 0 Step -1
            If Not rpU.IsCharacterLetter(strParts(lngIdx), False, False, False) Then Exit For
            If rpU.GetAttribute(objLastBranchElm, "name") <> strParts(lngIdx) Then Exit For
            If rpU.StartsWith(rpU.GetAttribute(objLastBranchElm, "repeat"), "user") Then
                strParts(lngIdx) = strParts(lngIdx) + "[@skey=$" & strSKeyParamName & " or $" & strSKeyParamName & "='']"
                Exit For
            End If
            objLastBranchElm = objLastBranchElm.parentNode
        Next
        SetSKeyConditionByXSourceWay = Join(strParts, "/")
        '
labExit:

    End Function
    Public Sub ClearOnlyForMarkedNodes(ByRef objXdsDocElement As MSXML2.IXMLDOMElement)
        Dim strOnlyForCondition As String = "[not(@only-for[contains(., '(" & rpSettings.AppSettings.BasicCustomerInstanceType & ")')])]"
        '
        If strOnlyForCondition <> "" Then Exit Sub

        ' Markers from an earlier pass are removed first, so only the current instance type
        ' decides what gets cleared.
        rpU.RemoveAttributes(objXdsDocElement.selectNodes("/XDS//*[@branch-clear]"), "branch-clear")
        ' Marks every node that has no only-for attribute containing "(type)" for the configured
        ' instance type. Nodes with no only-for attribute at all are marked too.
        rpU.SetAttributes(objXdsDocElement.selectNodes("/XDS//*" & strOnlyForCondition), "branch-clear", "")
        ' Only the topmost marked nodes are removed. Marked descendants go with their removed
        ' ancestor, so no node is removed twice.
        rpU.RemoveChildren(objXdsDocElement, "/XDS//*[@branch-clear and not(ancestor::*[@branch-clear])]")
        '
    End Sub

    ''' <summary>
    ''' Gives an external segment's name with the prefix the MTA element uses for the same
    ''' namespace. The segment's nsp prefix is looked up in the owner definition's xml-ns list to
    ''' get a uri, and that uri is looked up in objMtaElm's xml-ns list to get the MTA prefix. For
    ''' example, nsp "a" maps to uri U, U maps to MTA prefix "m", and the result is "m:Item".
    ''' </summary>
    Public Function GetMtaNameOfExtSegm(ByRef objExtSegmDefElm As MSXML2.IXMLDOMElement _
                                        , ByRef objMtaElm As MSXML2.IXMLDOMElement _
                                        , Optional ByRef objExtDocDefElm As MSXML2.IXMLDOMElement = Nothing _
                                        ) As String

        Dim strNameSegm, strNspSegm, strNspMTA  As String
        '
        GetMtaNameOfExtSegm = ""
        ' objExtDocDefElm is ByRef, so the owner definition found here is written back to the
        ' caller. GetSegmentReferenceInExtDoc passes it in to avoid looking it up for every step.
        If objExtDocDefElm Is Nothing _
        Then objExtDocDefElm = GetOwnerDefNode(objExtSegmDefElm)
        If objExtDocDefElm Is Nothing Then Exit Function
        '
        If objExtSegmDefElm.nodeName = "DocumentDef" Then strNameSegm = rpU.GetChildNdText(objExtSegmDefElm, "name") Else strNameSegm = rpU.GetAttribute(objExtSegmDefElm, "name")
        strNspSegm = rpU.GetAttribute(objExtDocDefElm.selectSingleNode("xml-ns[@name='" & rpU.GetAttribute(objExtSegmDefElm, "nsp") & "']"), "uri")
        ' Without a resolvable namespace the bare name is returned. When the uri is known but the
        ' MTA has no prefix for it, the bare name is returned as well.
        If strNspSegm = "" Then
            GetMtaNameOfExtSegm = strNameSegm
        Else
            strNspMTA = rpU.GetAttribute(objMtaElm.selectSingleNode("xml-ns[@uri='" & strNspSegm & "']"), "name")
            GetMtaNameOfExtSegm = strNspMTA & IIf(strNspMTA = "", "", ":") & strNameSegm
        End If

    End Function
    ''' <summary>
    ''' Appends a cxd:lang child to objCxdParentElm and copies into it the segment's identifying
    ''' attribute and the listed text properties in one language. It returns the new element, or
    ''' Nothing when the parent or segment is missing or no identifying attribute is found.
    ''' </summary>
    Public Function InsertCxdLangBySegment(ByRef objFromSegmElm As MSXML2.IXMLDOMElement _
                                            , ByRef objCxdParentElm As MSXML2.IXMLDOMElement _
                                            , Optional ByRef strIdAttrName As String = "" _
                                            , Optional ByRef strLangCode As String = "" _
                                            , Optional ByRef blnSetCodeAttr As Boolean = False _
                                           ) As MSXML2.IXMLDOMElement
        Dim objFromLangElm  As MSXML2.IXMLDOMElement = Nothing
        Dim arrPropKeysList()   As String = {"label", "descr", "comment", "content", "message", "place-holder", "confirm", "success", "html"}
        Dim strValue As String
        Dim i As Short

        InsertCxdLangBySegment = Nothing
        If objCxdParentElm Is Nothing Then Exit Function
        If objFromSegmElm Is Nothing Then GoTo labExit
        ' When the requested id attribute is empty, the first non-empty one of name, value and id
        ' is used instead. strIdAttrName is ByRef, so the caller sees which one was chosen.
        If rpU.GetAttribute(objFromSegmElm, strIdAttrName) = "" Then
            If rpU.GetAttribute(objFromSegmElm, "name") <> "" Then
                strIdAttrName = "name"
            ElseIf rpU.GetAttribute(objFromSegmElm, "value") <> "" Then
                strIdAttrName = "value"
            ElseIf rpU.GetAttribute(objFromSegmElm, "id") <> "" Then
                strIdAttrName = "id"
            Else
                GoTo labExit
            End If
        End If

        If strLangCode = "" Then strLangCode = rpSettings.AppSettings.BasicCustomerDefaultLang
        ' For the default language, properties are read straight from the segment's attributes.
        ' For any other language they come from its lang[@code] child. When that child is missing,
        ' the segment itself is used, so the default-language text is copied under the requested
        ' code.
        If strLangCode = rpSettings.AppSettings.BasicCustomerDefaultLang Then objFromLangElm = objFromSegmElm
        If objFromLangElm Is Nothing Then objFromLangElm = objFromSegmElm.selectSingleNode("lang[@code='" & strLangCode & "']")
        If objFromLangElm Is Nothing Then objFromLangElm = objFromSegmElm
        '
        InsertCxdLangBySegment = rpU.InsertElm(objCxdParentElm, "cxd:lang")
        If blnSetCodeAttr Then InsertCxdLangBySegment.setAttribute("code", strLangCode)
        ' The identifying value always comes from the segment, never from the lang child. Only the
        ' text properties are language-dependent.
        InsertCxdLangBySegment.setAttribute(strIdAttrName, rpU.GetAttribute(objFromSegmElm, strIdAttrName))
        '
        For i = 0 To UBound(arrPropKeysList)
            strValue = rpU.GetAttribute(objFromLangElm, arrPropKeysList(i))
            ' Empty properties are not written, so the cxd:lang element carries only the
            ' properties that have text.
            If strValue <> "" Then InsertCxdLangBySegment.setAttribute(arrPropKeysList(i), strValue)
        Next
            '
labExit:
    End Function
    ''' <summary>
    ''' Splits a string on a delimiter, ignoring any delimiter that appears between apostrophes, and
    ''' keeps the apostrophes in the parts. For example, "a;'b;c';d" gives "a", "'b;c'" and "d". The
    ''' defaults are ";" and "'". When the caller passes the same character for both roles, both are
    ''' reset to the defaults.
    ''' </summary>
    Public Function ApposSenseSplitingParts(ByRef strParts As String _
                                             , Optional ByRef strDelimiterChar As String = "" _
                                             , Optional ByRef strApposChar As String = "" _
                                            ) As String()
        Dim arrResultParts(-1)    As String
        Dim blnInApposition As Boolean
        Dim intPrevDelimIdx As Integer
        Dim strStepChar     As String
        Dim intStepIdx      As Integer

        If strApposChar = "" Then strApposChar = "'"
        If strDelimiterChar = "" Then strDelimiterChar = ";"
        If strDelimiterChar = strApposChar Then
            strApposChar = "'"
            strDelimiterChar = ";"
        End If
        For intStepIdx = 1 To Len(strParts)
            strStepChar = Mid(strParts, intStepIdx, 1)

            ' A delimiter closes the current part only outside a quoted stretch. Each apostrophe
            ' toggles that state, so an unpaired apostrophe suppresses every later split.
            If strStepChar = strDelimiterChar Then
                If Not blnInApposition _
                Then
                    Call rpU.AddStringToArray(arrResultParts _
                                              , Mid(strParts, intPrevDelimIdx + 1, (intStepIdx - (intPrevDelimIdx + 1))) _
                                              , False, True, False)
                    intPrevDelimIdx = intStepIdx
                End If
            ElseIf strStepChar = strApposChar _
            Then
                blnInApposition = Not blnInApposition
            End If
        Next
        ' After the loop, intStepIdx is Len+1, so this adds the tail after the last delimiter when
        ' it is non-empty. An empty input leaves intStepIdx at 1 and returns an empty array.
        If intPrevDelimIdx + 1 < intStepIdx Then _
            Call rpU.AddStringToArray(arrResultParts _
                                      , Mid(strParts, intPrevDelimIdx + 1, (intStepIdx - (intPrevDelimIdx + 1))) _
                                      , False, True, False)
        ' Clone hands the caller a separate copy of the array. Option Strict Off lets the Object
        ' it returns convert to String().
        ApposSenseSplitingParts = arrResultParts.Clone
    End Function

    ''' <summary>
    ''' Lists the non-empty attributes named strNameType on the mapp-to-app children of the
    ''' segment's mapping parent. The default attribute is "application". When strAppName is given,
    ''' only mapp-to-app nodes with that application are included.
    ''' </summary>
    Public Function GetMappToAppAttribNdLst(Optional ByRef strNameType As String = "" _
                                    , Optional ByRef objSegmElm As MSXML2.IXMLDOMElement = Nothing _
                                    , Optional ByVal strAppName As String = "" _
                                    ) As MSXML2.IXMLDOMNodeList
        Dim objMappToAppParElm As MSXML2.IXMLDOMElement
        '
        GetMappToAppAttribNdLst = Nothing
        If IsNothing(objSegmElm) Then objSegmElm = Nothing
        If objSegmElm Is Nothing Then Exit Function
        If strNameType = "" Then strNameType = "application"
        If strAppName <> "" Then strAppName = "[@application='" & strAppName & "']"
        objMappToAppParElm = GetMappToAppParentElem(objSegmElm)
        If objMappToAppParElm Is Nothing Then
            ' Without a mapping parent, a query for child elements named xxxx is returned instead
            ' of Nothing. This gives callers a node list to iterate, normally with no items.
            GetMappToAppAttribNdLst = objSegmElm.selectNodes("xxxx")
        Else
            GetMappToAppAttribNdLst = objMappToAppParElm.selectNodes("mapp-to-app" & strAppName & "/@" & strNameType & "[.!='']")
        End If
        '
    End Function
    ''' <summary>
    ''' Resolves the mapp-to-app element that a mapping node belongs to. A mapp-to-app node is
    ''' returned itself. An unmapped, pack or join-mapp node returns its parent when that parent is
    ''' a mapp-to-app. Any other node needs an alias or an application name, except mapp-to, whose
    ''' ref attribute supplies them.
    ''' </summary>
    Public Function GetMappToAppElem(ByRef objMatchElem As MSXML2.IXMLDOMElement _
                                     , Optional ByRef strAlias As String = "" _
                                     , Optional ByRef strAppName As String = "" _
                                     , Optional ByRef strAppDocType As String = "" _
                                     , Optional ByRef objMappToAppParElm As MSXML2.IXMLDOMElement = Nothing _
                                    ) As MSXML2.IXMLDOMElement
        Dim strValueArr() As String
        '
        GetMappToAppElem = Nothing
        If objMatchElem Is Nothing Then Exit Function
        If objMatchElem.nodeName = "mapp-to-app" Then
            GetMappToAppElem = objMatchElem
        Else
            '
            If strAlias = "" And strAppName = "" _
            And objMatchElem.nodeName <> "mapp-to" _
            And objMatchElem.nodeName <> "unmapped" _
            And objMatchElem.nodeName <> "pack" _
            And objMatchElem.nodeName <> "join-mapp" _
            Then Exit Function
            '
            If objMatchElem.nodeName = "unmapped" Or objMatchElem.nodeName = "pack" Or objMatchElem.nodeName = "join-mapp" Then
                GetMappToAppElem = objMatchElem.parentNode
                If GetMappToAppElem.nodeName <> "mapp-to-app" Then GetMappToAppElem = Nothing
            Else
                If objMappToAppParElm Is Nothing _
                Then objMappToAppParElm = GetMappToAppParentElem(objMatchElem)
                If objMappToAppParElm Is Nothing Then Exit Function
                If strAlias = "" And strAppName = "" Then
                    ' Appending "::" guarantees that index 1 exists. A ref of "crm:Order" gives
                    ' application "crm" and document "Order". A ref of ":billing" gives alias
                    ' "billing". The three string parameters are ByRef, so the parsed values go
                    ' back to the caller.
                    strValueArr = Split(rpU.GetAttribute(objMatchElem, "ref") & "::", ":")
                    strAppName = strValueArr(0)
                    If strAppName = "" Then
                        strAlias = strValueArr(1)
                        If strAlias = "" Then Exit Function
                    Else
                        strAppDocType = strValueArr(1)
                    End If
                End If
                If strAppName = "" Then
                    GetMappToAppElem = objMappToAppParElm.selectSingleNode("mapp-to-app[@purpose='" & strAlias & "']")
                Else
                    ' With a known document type, the node must match both the application and the
                    ' document. Without one, any mapp-to-app of that application with a non-empty
                    ' document attribute is accepted.
                    GetMappToAppElem = objMappToAppParElm.selectSingleNode("mapp-to-app[@application='" & strAppName & "' and @document" & IIf(strAppDocType = "", "[.!='']", "='" & strAppDocType & "'") & "]")
                End If
            End If
        End If
        '
    End Function
    ''' <summary>
    ''' Returns "application:document" for the mapp-to-app that governs objMappElem, or "" if either
    ''' part is missing. No alias or application is passed, so only mapp-to-app, mapp-to, unmapped,
    ''' pack and join-mapp nodes can resolve.
    ''' </summary>
    Public Function GetMappAppAndDocNames(ByRef objMappElem As MSXML2.IXMLDOMElement _
                                         , Optional ByRef objMappToAppParElm As MSXML2.IXMLDOMElement = Nothing _
                                        ) As String
        Dim objAppElem       As MSXML2.IXMLDOMElement
        Dim strDocType       As String
        Dim strApp           As String
        '
        GetMappAppAndDocNames = ""
        objAppElem = GetMappToAppElem(objMappElem, , , , objMappToAppParElm)
        If objAppElem Is Nothing Then Exit Function
        strApp = rpU.GetAttribute(objAppElem, "application")
        strDocType = rpU.GetAttribute(objAppElem, "document")
        If strDocType = "" Or strApp = "" Then Exit Function
        GetMappAppAndDocNames = strApp & ":" & strDocType

    End Function

    ''' <summary>
    ''' Finds the node that holds the mapp-to-app children for a segment. Definition nodes and
    ''' services are their own holder. Any other node uses its nearest services ancestor and,
    ''' failing that, its nearest DocumentDef, ElementDef or AreaDef ancestor. A Nothing input
    ''' returns Nothing.
    ''' </summary>
    Public Function GetMappToAppParentElem(ByRef objSegmentElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement

        If objSegmentElm Is Nothing Then Exit Function

        If objSegmentElm.nodeName = "mapp-to-app" Then GetMappToAppParentElem = objSegmentElm.parentNode

        Select Case objSegmentElm.nodeName
            Case "ElementDef", "AreaDef", "DocumentDef", "services"
                GetMappToAppParentElem = objSegmentElm
            Case Else
                GetMappToAppParentElem = objSegmentElm.selectSingleNode("ancestor::services[1]")
                If GetMappToAppParentElem Is Nothing _
                Then GetMappToAppParentElem = objSegmentElm.selectSingleNode("ancestor::*[name()='DocumentDef' or name()='ElementDef' or name()='AreaDef'][1]")
        End Select
    End Function
    ''' <summary>
    ''' Returns the view-of attribute from its first "/" onward when that slash is not the first
    ''' character. For example, "crm:Order/lines" gives "/lines". A value that starts with "/" or
    ''' contains no slash is returned unchanged.
    ''' </summary>
    Public Function GetNoColonsViewOf(ByRef objSegmentElm As MSXML2.IXMLDOMElement) As String

        Dim intColonIdx      As Integer
        '
        GetNoColonsViewOf = rpU.GetAttribute(objSegmentElm, "view-of")
        If GetNoColonsViewOf = "" Then Exit Function
        intColonIdx = InStr(1, GetNoColonsViewOf, "/")
        If intColonIdx = 0 Then
        ElseIf intColonIdx > 1 Then
            GetNoColonsViewOf = Mid(GetNoColonsViewOf, intColonIdx)
        End If

    End Function
    ''' <summary>
    ''' Picks the segment's data-definition identifier. The dad-id attribute comes first, then
    ''' own-array. Otherwise it climbs through DocumentDef, area, content and element nodes, taking
    ''' the second-to-last step of the first psk-dad-path or pdk-dad-path found. For example,
    ''' "/a/b/c" yields "b".
    ''' </summary>
    Public Function GetDADId(ByRef objSegmElm As MSXML2.IXMLDOMElement) As String
        Dim objRepElm        As MSXML2.IXMLDOMElement
        '
        GetDADId = rpU.GetAttribute(objSegmElm, "dad-id")

        If GetDADId <> "" Then Exit Function

        GetDADId = rpU.GetAttribute(objSegmElm, "own-array")
        If GetDADId <> "" Then Exit Function

        objRepElm = objSegmElm
        ' The climb ends at the first node of any other kind. If the starting node is not one of
        ' the four kinds, the loop never runs and the result is "".
        Do While GetDADId = "" And (objRepElm.nodeName = "DocumentDef" Or objRepElm.nodeName = "area" Or objRepElm.nodeName = "content" Or objRepElm.nodeName = "element")
            GetDADId = rpU.GetAttribute(objRepElm, "psk-dad-path")
            If GetDADId = "" Then GetDADId = rpU.GetAttribute(objRepElm, "pdk-dad-path")
            GetDADId = rpU.SubstrAfterLast(rpU.SubstrBeforeLast(GetDADId, "/"), "/")

            objRepElm = objRepElm.parentNode
        Loop
    End Function
    ''' <summary>
    ''' Returns the steps of a data path as a comma list. It reads foreign-dad-path when
    ''' blnForeignDP is set, and dad-path otherwise. When that is empty, it falls back to an area
    ''' with the same select-num under the nearest content, or, for non-foreign sources, to
    ''' psk-dad-path on an area or pdk-dad-path on a DocumentDef.
    ''' </summary>
    Public Function GetStDads(ByRef objSegmElm As MSXML2.IXMLDOMElement, Optional ByVal blnForeignDP As Boolean = False _
                              , Optional ByVal blnRemoveMain As Boolean = False _
                             ) As String
        Dim objAreaElm       As MSXML2.IXMLDOMElement
        '
        GetStDads = rpU.GetAttribute(objSegmElm, CStr(IIf(blnForeignDP, "foreign-dad-path", "dad-path")))
        If GetStDads = "" Then
            If blnForeignDP Then
                If GetStDads = "" Then GetStDads = rpU.GetAttribute(objSegmElm.selectSingleNode("ancestor::content[1]//area[@select-num='" & rpU.GetAttribute(objSegmElm, "select-num") & "' and @foreign-dad-path]"), "foreign-dad-path")
                ' The trailing "/" added on foreign paths makes the last step survive the final
                ' trimming. For example, "/m/s/t" becomes "/m/s/t/" and gives "m,s,t", while a
                ' dad-path "/m/s/t" without it gives "m,s".
                If GetStDads <> "" Then GetStDads = GetStDads & "/"
            Else
                ' A source value of the form "foreign:..." switches a non-foreign request to the
                ' foreign path, including its trailing slash.
                Select Case rpU.SubstrBefore(rpU.GetAttribute(objSegmElm, "source"), ":")
                    Case "foreign"
                        GetStDads = rpU.GetAttribute(objSegmElm, "foreign-dad-path")
                        If GetStDads = "" Then GetStDads = rpU.GetAttribute(objSegmElm.selectSingleNode("ancestor::content[1]//area[@select-num='" & rpU.GetAttribute(objSegmElm, "select-num") & "' and @foreign-dad-path]"), "foreign-dad-path")
                        If GetStDads <> "" Then GetStDads = GetStDads & "/"
                    Case Else
                        objAreaElm = objSegmElm.selectSingleNode("ancestor-or-self::area[@psk-dad-path][1]")
                        GetStDads = rpU.GetAttribute(objAreaElm, "psk-dad-path")
                        If GetStDads = "" Then
                            objAreaElm = objSegmElm.selectSingleNode("ancestor-or-self::DocumentDef[@pdk-dad-path][1]")
                            GetStDads = rpU.GetAttribute(objAreaElm, "pdk-dad-path")
                        End If
                End Select
            End If
        ElseIf blnForeignDP Then
            If GetStDads <> "" Then GetStDads = GetStDads & "/"
        End If
        '
        If GetStDads <> "" Then _
            GetStDads = rpU.SubstrBeforeLast(rpU.SubstrAfter(GetStDads, "/"), "/").Replace("/", ",")
        ' blnRemoveMain removes the first listed step, so "m,s,t" becomes "s,t".
        If blnRemoveMain And GetStDads <> "" Then _
            GetStDads = rpU.SubstrAfter(GetStDads, ",")
        '
    End Function
    ''' <summary>
    ''' Sets or removes one part of the dad-info composite attribute. An empty value removes the
    ''' part. If the attribute cannot be parsed, the element is left unchanged.
    ''' </summary>
    Public Sub setDadInfoPart(ByRef objSegmElement As MSXML2.IXMLDOMElement _
                              , ByVal strDadPartName As String _
                              , ByVal strDadPartValue As String _
                             )
        Const PROP_NAME = "dad-info"
        Dim objDadInfoComp   As New CblvCompositeProperty
        If objSegmElement Is Nothing _
        Or strDadPartName = "" _
        Then Exit Sub
        If Not objDadInfoComp.ReadContent(PROP_NAME, rpU.GetAttribute(objSegmElement, PROP_NAME)) Then Exit Sub

        If strDadPartValue = "" Then
            objDadInfoComp.RemovePart(strDadPartName)
        Else
            objDadInfoComp.SetPartValue(strDadPartName, strDadPartValue)
        End If
        Call objSegmElement.setAttribute(PROP_NAME, Trim(objDadInfoComp.ComposeContent))

        ' If the recomposed text is empty, the attribute is removed altogether rather than left as
        ' an empty string.
        If rpU.GetAttribute(objSegmElement, PROP_NAME) = "" Then _
            Call objSegmElement.removeAttribute(PROP_NAME)

    End Sub
    ''' <summary>
    ''' Inserts "../" after the first character of every piece that follows a "~r" marker, so each
    ''' marked reference climbs one more level. For example, "a~r/b~r/c" becomes "a~r/../b~r/../c".
    ''' The text before the first marker is left alone.
    ''' </summary>
    Public Function AddToParentStep(ByRef strExpress As String) As String
        Dim strValueArr() As String
        Dim i                As Short
        '
        strValueArr = Split(strExpress, "~r")
        For i = 1 To UBound(strValueArr)
            strValueArr(i) = Left(strValueArr(i), 1) & "../" & Mid(strValueArr(i), 2)
        Next i
        '
        AddToParentStep = Join(strValueArr, "~r")

    End Function
    ''' <summary>
    ''' Computes a relative reference between two segments. Any in-document reference not supplied
    ''' is built by GetSegmentReferenceInDocument, and both are then passed to
    ''' rpU.GetRelRefBetweenGnrl. The two reference parameters are ByRef, so the computed references
    ''' are written back.
    ''' </summary>
    Public Function GetRelRefBetween(ByRef objSegFromElem As MSXML2.IXMLDOMElement _
                                     , ByRef objSegToElem As MSXML2.IXMLDOMElement _
                                     , Optional ByRef strSegFromInDocRef As String = "" _
                                     , Optional ByRef strSegToInDocRef As String = "" _
                                    ) As String
        '
        If IsNothing(strSegToInDocRef) Then strSegToInDocRef = ""
        If IsNothing(strSegFromInDocRef) Then strSegFromInDocRef = ""

        If strSegToInDocRef = "" Then strSegToInDocRef = GetSegmentReferenceInDocument(objSegToElem)
        If strSegFromInDocRef = "" Then strSegFromInDocRef = GetSegmentReferenceInDocument(objSegFromElem)
        '
        GetRelRefBetween = rpU.GetRelRefBetweenGnrl(strSegFromInDocRef, strSegToInDocRef)
        '
    End Function
    Public Function GetLangProperty(ByRef objSegmElem As MSXML2.IXMLDOMElement _
                                    , ByVal strPropName As String _
                                    , ByVal strLangCode As String _
                                    , Optional ByVal blnSegmDefNode As Boolean = False _
                                   ) As String
        '
        GetLangProperty = ""
        If objSegmElem Is Nothing Or strPropName = "" Then Exit Function
        If strLangCode = "" Then strLangCode = rpSettings.AppSettings.BasicCustomerDefaultLang
        '
        If strLangCode = rpSettings.AppSettings.BasicCustomerDefaultLang Then
            If blnSegmDefNode Then
                GetLangProperty = rpU.GetChildNdText(objSegmElem, strPropName)
            Else
                GetLangProperty = rpU.GetAttribute(objSegmElem, strPropName)
            End If
        Else
            GetLangProperty = rpU.GetChildNdAttr(objSegmElem, "lang[@code='" & strLangCode & "']", strPropName)
            ' Only label falls back. When no translation exists, the recursive call with an empty
            ' code returns the default-language label. Every other property stays empty.
            If strPropName = "label" And GetLangProperty = "" Then _
                GetLangProperty = GetLangProperty(objSegmElem, strPropName, "", blnSegmDefNode)
        End If

    End Function
    Public Sub SetLangProperty(ByRef objIntoElem As MSXML2.IXMLDOMElement _
                               , ByVal strLangCode As String _
                               , ByVal strPropName As String _
                               , ByVal strPropValue As String _
                               , Optional ByVal blnSkipAddOnEmptyValue As Boolean = False _
                              )
        Dim objLangPropElm   As MSXML2.IXMLDOMElement
        If strLangCode = "" Then Exit Sub
        ' And binds tighter than Or here, so an empty value is skipped only when
        ' blnSkipAddOnEmptyValue is set. Otherwise an empty value is written.
        If objIntoElem Is Nothing Or strPropName = "" Or strPropValue = "" And blnSkipAddOnEmptyValue Then Exit Sub
        ' Each language has at most one lang child per code under objIntoElem. It is created with
        ' its code on first use, and later calls add attributes to it.
        objLangPropElm = objIntoElem.selectSingleNode("lang[@code='" & strLangCode & "']")
        If objLangPropElm Is Nothing Then
            objLangPropElm = rpU.InsertElm(objIntoElem, "lang")
            objLangPropElm.setAttribute("code", strLangCode)
        End If
        objLangPropElm.setAttribute(strPropName, strPropValue)
    End Sub
    ''' <summary>
    ''' Returns the lang children with a non-empty code under the segment's nearest definition
    ''' ancestor. That ancestor may be any ...Def node, not only a DocumentDef. Nothing is returned
    ''' when no owner definition exists.
    ''' </summary>
    Public Function GetOwnerDocLangNdLst(ByRef objSegmElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMNodeList
        Dim objOwnerDefElem As MSXML2.IXMLDOMElement = GetOwnerDefNode(objSegmElem)
        '
        GetOwnerDocLangNdLst = Nothing
        If objSegmElem Is Nothing Then Exit Function
        If objOwnerDefElem Is Nothing Then Exit Function
        GetOwnerDocLangNdLst = objOwnerDefElem.selectNodes("lang[@code!='']")
    End Function

    ''' <summary>
    ''' Overload by document name that searches every Definition_Group regardless of idx. The
    ''' idx-based SelectFinalSegment is not used here.
    ''' </summary>
    Public Function GetOwnerDocLangNdLst(ByRef strDocDefName As String _
                                         , ByRef objAnyXdsRefElm As MSXML2.IXMLDOMElement _
                                        ) As MSXML2.IXMLDOMNodeList
        Dim objDocDefElem    As MSXML2.IXMLDOMElement
        '
        GetOwnerDocLangNdLst = Nothing
        If objAnyXdsRefElm Is Nothing Then Exit Function
        objDocDefElem = objAnyXdsRefElm.selectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & strDocDefName & "']")
        If objDocDefElem Is Nothing Then Exit Function
        GetOwnerDocLangNdLst = objDocDefElem.selectNodes("lang[@code!='']")
    End Function
    ''' <summary>
    ''' Finds the repeatable segment that the data comes from. It starts at the node selected by the
    ''' segment's own xsource-way XPath, or at the segment itself when blnSegmentIsSrc is set, and
    ''' climbs until IsSegmentRepeatable accepts a node. A content, services, DocumentDef,
    ''' InterfaceDef or interface ancestor always ends the climb.
    ''' </summary>
    Public Function GetSourceRepeatSegm(ByRef objSegmElm As MSXML2.IXMLDOMElement, Optional ByRef blnSegmentIsSrc As Boolean = False) As MSXML2.IXMLDOMElement
        If blnSegmentIsSrc Then
            GetSourceRepeatSegm = objSegmElm
        Else
            GetSourceRepeatSegm = objSegmElm.selectSingleNode(CStr(objSegmElm.getAttribute("xsource-way")))
        End If

        If GetSourceRepeatSegm Is Nothing Then Exit Function
        Do While Not IsSegmentRepeatable(GetSourceRepeatSegm)
            GetSourceRepeatSegm = GetSourceRepeatSegm.parentNode
        Loop
    End Function
    Public Function GetDocLabelByName(ByRef strDocName As String _
                                             , ByRef objAnyXdsRefElm As MSXML2.IXMLDOMElement _
                                    ) As String
        On Error Resume Next
        ' When no definition or label exists, reading .text on Nothing raises an error. Resume
        ' Next then leaves the result unassigned, which VB compares equal to "".
        GetDocLabelByName = SelectFinalSegment(objAnyXdsRefElm, strDocName, "/label").text
        On Error GoTo 0

    End Function
    Public Function GetDocShortByName(ByRef strDocName As String _
                                             , ByRef objAnyXdsRefElm As MSXML2.IXMLDOMElement _
                                    ) As String
        On Error Resume Next
        ' Same pattern as GetDocLabelByName, reading the short child instead of label.
        GetDocShortByName = SelectFinalSegment(objAnyXdsRefElm, strDocName, "/short").text
        On Error GoTo 0

    End Function
    Public Function GetDocElemByName(ByRef strDocName As String _
                                    , ByRef objAnyXdsRefElm As MSXML2.IXMLDOMElement _
                                    , Optional ByRef blnDesigner As Boolean = False _
                                    , Optional ByRef strExternAppName As String = "" _
                                    ) As MSXML2.IXMLDOMElement
        On Error Resume Next
        If strExternAppName <> "" Then
            GetDocElemByName = objAnyXdsRefElm.selectSingleNode(IIf(blnDesigner, "/*", "") & "/XDS/External_Definitions/External_Application[@name='" & strExternAppName & "']/DocumentDef[name='" & strDocName & "']")
        ElseIf blnDesigner Then
            GetDocElemByName = objAnyXdsRefElm.selectSingleNode("/*/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & strDocName & "']")
        Else
            GetDocElemByName = SelectFinalSegment(objAnyXdsRefElm, strDocName)
        End If
        On Error GoTo 0

    End Function
    Public Function GetAreaTmpElmByName(ByRef strTmpName As String _
                                       , ByRef objAnyXdsRefElm As MSXML2.IXMLDOMElement _
                                       , Optional ByRef blnDesigner As Boolean = False _
                                      ) As MSXML2.IXMLDOMElement
        On Error Resume Next
        ' Area templates are looked up by their name child. Designer mode expects the XDS element
        ' one level deeper, as in GetDocElemByName.
        GetAreaTmpElmByName = objAnyXdsRefElm.selectSingleNode(IIf(blnDesigner, "/*", "") & "/XDS/Area_Templates/Area_Defs_Group/AreaDef[name='" & strTmpName & "']")
        On Error GoTo 0
    End Function
    Public Function GetDocumentNameFromXDSPath(ByRef strXDSPath As String) As String

        ' Takes the quoted name after DocumentDef[name=' in a path such as those built by
        ' GetSegmentWayInXDS. For example, ".../DocumentDef[name='Order']/content" gives "Order".
        GetDocumentNameFromXDSPath = _
            rpU.SubstrBefore(rpU.SubstrAfter(strXDSPath, "DocumentDef[name='"), "'")
    End Function
    ''' <summary>
    ''' Structural nodes (content, services, DocumentDef, InterfaceDef and interface) always count
    ''' as repeatable. Other nodes count when the type word of their repetition attribute, read
    ''' after removing spaces, is user, depend, meta or view. A Nothing node is not repeatable.
    ''' </summary>
    Public Function IsSegmentRepeatable(ByRef objSegmElm As MSXML2.IXMLDOMElement) As Boolean
        Dim strRepeat        As String
        '
        If IsNothing(objSegmElm) Then Exit Function
        Select Case objSegmElm.nodeName
            Case "content", "services", "DocumentDef", "InterfaceDef", "interface"
                IsSegmentRepeatable = True
        End Select

        strRepeat = rpU.GetWordValue(rpU.RemoveAllSpaces(rpU.GetAttribute(objSegmElm, "repetition")), "type", False)
        '
        Select Case strRepeat
            Case "user", "depend", "meta", "view"
                IsSegmentRepeatable = True
        End Select

    End Function
    ''' <summary>
    ''' Checks only the first character against the ASCII ranges for "-" (45), digits (48-57), upper
    ''' case (65-90), "_" (95) and lower case (97-122). Capitals, dash and underscore are further
    ''' gated by the syntax settings. Digits are always accepted. An empty string makes Asc raise an
    ''' error.
    ''' </summary>
    Public Function IsCharValidForName(ByRef strChar As String) As Boolean

        Dim intAscii         As Short
        '
        intAscii = Asc(Left(strChar, 1))
        With rpSettings.AppSettings
            If intAscii <> 45 And _
                        (intAscii < 48 Or intAscii > 57) And _
                        (intAscii < 65 Or intAscii > 90) And _
                        intAscii <> 95 And _
                        (intAscii < 97 Or intAscii > 122) _
            Then
                IsCharValidForName = False
            ElseIf intAscii >= 65 And intAscii <= 90 And Not .SyntaxNamesCapitalLetters Then
                IsCharValidForName = False
            ElseIf intAscii = 45 And Not .SyntaxNamesDashValid Then
                IsCharValidForName = False
            ElseIf intAscii = 95 And Not .SyntaxNamesUnderscoreValid Then
                IsCharValidForName = False
            Else
                IsCharValidForName = True
            End If
        End With
        '
    End Function
    ''' <summary>
    ''' Builds a short code from an underscore-separated name. Each word keeps its first letter,
    ''' then consonants up to a per-word limit of 4, 3, 2 or 1 for 1, 2, 3-4 or more words. For
    ''' example, "order_line" gives "ord" and "ln", so "ordln". Inputs shorter than 5 characters
    ''' only have "_" replaced by "x".
    ''' </summary>
    Public Function ShortDownText(ByRef strText As String) As String
        Dim intIdx           As Short
        Dim intResultMaxLen  As Short
        Dim strChar          As String
        Dim arrWords()       As String
        Dim strWord          As String
        Dim i                As Integer
        '
        ShortDownText = ""
        If Len(strText) < 5 Then
            ShortDownText = Replace(strText, "_", "x")
            Exit Function
        End If
        arrWords = Split(strText, "_")
        Select Case UBound(arrWords)
            Case 0
                intResultMaxLen = 4
            Case 1
                intResultMaxLen = 3
            Case 2, 3
                intResultMaxLen = 2
            Case Else
                intResultMaxLen = 1
        End Select
        For i = 0 To UBound(arrWords)
            strWord = Left(arrWords(i), 1)
            For intIdx = 2 To Len(arrWords(i))
                strChar = Mid(arrWords(i), intIdx, 1)
                Select Case strChar
                    ' Spaces and vowels, y included, are skipped after the first letter in any
                    ' case, because of Option Compare Text. The first letter of each word is
                    ' always kept, even when it is a vowel.
                    Case " ", "a", "e", "i", "o", "u", "y"
                    Case Else
                        If Len(strWord) < intResultMaxLen Then
                            strWord = strWord & strChar
                        Else
                            Exit For
                        End If
                End Select
            Next
            ShortDownText = ShortDownText & strWord
        Next
        ' A leading key-style prefix drops its k. For example, "pskey" first shortens to "psk" and
        ' then becomes "ps".
        If Mid(ShortDownText, 3, 1) = "k" Then
            Select Case Left(ShortDownText, 3)
                Case "fdk", "fsk", "psk", "pdk", "tak", "tdk"
                    ShortDownText = Left(ShortDownText, 2) & Mid(ShortDownText, 4)
                Case Else
            End Select
        End If

    End Function
    ''' <summary>
    ''' Splits a data-type code into four strings: the four-letter type, then size or precision,
    ''' scale, and currency symbol. For example, "varchar(40)" gives "varc" and "40", and
    ''' "numb(10,2)" gives "numb", "10" and "2". Empty input returns four unset strings. An unknown
    ''' type returns four empty strings.
    ''' </summary>
    Public Function ReadDType(ByRef strDTypeValue As String) As String()
        Dim strValuesArr(3) As String
        Dim arrValuesList() As String
        Dim strExtractedDType As String
        '
        If strDTypeValue = "" Then
            ReadDType = strValuesArr.Clone
            Exit Function
        End If
        strValuesArr(0) = Left(strDTypeValue, 4)
        arrValuesList = Split(strDTypeValue, "(")
        Select Case strValuesArr(0)
            Case "numb"
                ' The closing parenthesis is still attached to the second number, so the last
                ' character of that piece is cut off.
                strValuesArr(1) = rpU.SubstrBefore(arrValuesList(1), ",")
                strValuesArr(2) = rpU.SubstrBetween(arrValuesList(1), ",")
                strValuesArr(2) = Left(strValuesArr(2), Len(strValuesArr(2)) - 1)
                strValuesArr(3) = ""
            Case "char", "varc", "text"
                strValuesArr(1) = rpU.SubstrBefore(arrValuesList(1), ")")
                strValuesArr(2) = ""
                strValuesArr(3) = ""
            ' The Case test ignores letter case, so "Date" also matches "date...". These types
            ' carry no parameters.
            Case "bool", "Date", "time", "imag", "file", "nkey", "dttm"
                strValuesArr(1) = ""
                strValuesArr(2) = ""
                strValuesArr(3) = ""
            Case "curr"
                strValuesArr(1) = rpU.SubstrBefore(arrValuesList(1), ",")
                strValuesArr(2) = rpU.SubstrBetween(arrValuesList(1), ",")
                strValuesArr(3) = Split(arrValuesList(1), ",")(2)
                ' The third comma piece loses its closing parenthesis and then has its surrounding
                ' apostrophes removed by rpU.PickUpFromApostrophes.
                strValuesArr(3) = rpU.PickUpFromApostrophes(Left(strValuesArr(3), Len(strValuesArr(3)) - 1))
            Case Else
                strValuesArr(0) = ""
                strValuesArr(1) = ""
                strValuesArr(2) = ""
                strValuesArr(3) = ""
        End Select
        ReadDType = strValuesArr.Clone

    End Function
    ''' <summary>
    ''' Splits a field-type code into its three-letter kind and up to three parameters. Only the
    ''' first "(" splits, because of the limit of 2. Unlike ReadDType, an unknown kind keeps its
    ''' prefix in slot 0 and leaves the other slots unset.
    ''' </summary>
    Public Function ReadFType(ByRef strFTypeValue As String) As String()
        Dim strValuesArr(3)  As String
        Dim arrValuesList()  As String
        Dim strExtractedDType As String
        '
        If strFTypeValue = "" Then
            ReadFType = strValuesArr.Clone
            Exit Function
        End If
        strValuesArr(0) = Left(strFTypeValue, 3)
        arrValuesList = Split(strFTypeValue, "(", 2)
        Select Case strValuesArr(0)
            Case "txf"
                strValuesArr(1) = rpU.SubstrBefore(arrValuesList(1), ",")
                strValuesArr(2) = rpU.SubstrBetween(arrValuesList(1), ",")
                strValuesArr(3) = Split(arrValuesList(1), ",")(2)
                ' The last parameter of each kind carries the closing parenthesis, which is
                ' removed by dropping the final character.
                strValuesArr(3) = Left(strValuesArr(3), Len(strValuesArr(3)) - 1)
            Case "txa", "img"
                strValuesArr(1) = rpU.SubstrBefore(arrValuesList(1), ",")
                strValuesArr(2) = rpU.SubstrBetween(arrValuesList(1), ",")
                strValuesArr(2) = Left(strValuesArr(2), Len(strValuesArr(2)) - 1)
                strValuesArr(3) = ""
            Case "drd"
                strValuesArr(1) = rpU.SubstrBefore(arrValuesList(1), ",")
                strValuesArr(1) = Left(strValuesArr(1), Len(strValuesArr(1)) - 1)
                strValuesArr(2) = ""
                strValuesArr(3) = ""
            Case "chb"
                strValuesArr(1) = ""
                strValuesArr(2) = ""
                strValuesArr(3) = ""
            Case "chd"
                strValuesArr(1) = rpU.SubstrBefore(arrValuesList(1), ",")
                strValuesArr(2) = rpU.SubstrBetween(arrValuesList(1), ",")
                strValuesArr(2) = Left(strValuesArr(2), Len(strValuesArr(2)) - 1)
                strValuesArr(3) = ""
            Case Else
        End Select
        ReadFType = strValuesArr.Clone

    End Function
    ''' <summary>
    ''' Returns the name attribute of the first element child that is an element or area, or a text
    ''' node when blnIsTextSegment is set. Comments, text nodes and other element kinds are passed
    ''' over. The result is "" when nothing qualifies.
    ''' </summary>
    Public Function GetNameOfFirstChildSegment(ByRef objParentNode As MSXML2.IXMLDOMNode, ByRef blnIsTextSegment As Boolean) As String
        Dim objCnNodeLst     As MSXML2.IXMLDOMNodeList
        Dim lngIdx           As Short
        '
        GetNameOfFirstChildSegment = ""
        objCnNodeLst = objParentNode.childNodes
        '
        For lngIdx = 0 To objCnNodeLst.length - 1
            If objCnNodeLst.Item(lngIdx).nodeType <> MSXML2.DOMNodeType.NODE_ELEMENT Then GoTo labNext
            If objCnNodeLst.Item(lngIdx).nodeName = "text" And blnIsTextSegment Then
                GetNameOfFirstChildSegment = rpU.GetAttribute(objCnNodeLst.Item(lngIdx), "name")
                Exit For
            ElseIf objCnNodeLst.Item(lngIdx).nodeName = "element" Then
                GetNameOfFirstChildSegment = rpU.GetAttribute(objCnNodeLst.Item(lngIdx), "name")
                Exit For
            ElseIf objCnNodeLst.Item(lngIdx).nodeName = "area" Then
                GetNameOfFirstChildSegment = rpU.GetAttribute(objCnNodeLst.Item(lngIdx), "name")
                Exit For
            End If
labNext:
        Next
    End Function
    ''' <summary>
    ''' Replaces every named step of a path with "-" but keeps ".", ".." and empty steps. For
    ''' example, "../a/b" becomes "../-/-" and "/a" becomes "/-", because the leading empty step
    ''' contributes no text. The path's shape is preserved while the names are erased.
    ''' </summary>
    Public Function ConvertAllStepsToDashes(ByVal strSourceSyntax As String) As String
        Dim arrSteps()       As String
        Dim intStepIdx       As Short
        Dim strSlash         As String
        Dim i                As Integer
        '
        arrSteps = Split(strSourceSyntax, "/")
        ConvertAllStepsToDashes = ""
        For i = 0 To UBound(arrSteps)
            If intStepIdx = 0 Then
                strSlash = ""
            Else
                strSlash = "/"
            End If
            If arrSteps(i) = "" Then
                ConvertAllStepsToDashes = ConvertAllStepsToDashes & strSlash
            ElseIf arrSteps(i) = "." Then
                ConvertAllStepsToDashes = ConvertAllStepsToDashes & strSlash & "."
            ElseIf arrSteps(i) = ".." Then
                ConvertAllStepsToDashes = ConvertAllStepsToDashes & strSlash & ".."
            Else
                ConvertAllStepsToDashes = ConvertAllStepsToDashes & strSlash & "-"
            End If
            intStepIdx = intStepIdx + 1
        Next
    End Function

    Public Function GetNameFromXDSStep(ByRef strXDSStepSyntax As String) As String
        Dim intNameIdx       As Integer
        '
        GetNameFromXDSStep = ""
        intNameIdx = 0 + InStr(1, strXDSStepSyntax, "@name=")
        If intNameIdx <= 0 Then Exit Function
        GetNameFromXDSStep = GetFirstName(Mid(strXDSStepSyntax, intNameIdx + 6))
        '
    End Function
    ''' <summary>
    ''' For a non-pseudo owner definition (pseudo child empty or "none"), returns its view-of text
    ''' or, failing that, its name, and reports the node kind through strDefType. For a pseudo
    ''' definition it returns "" and leaves strDefType unchanged.
    ''' </summary>
    Public Function GetDbOwnerDefName(ByRef objSegmentNode As MSXML2.IXMLDOMNode _
                                      , Optional ByRef strDefType As String = "" _
                                     ) As String
        Dim objOwnerDefElm   As MSXML2.IXMLDOMElement
        Dim strPseudo        As String
        '
        GetDbOwnerDefName = ""
        objOwnerDefElm = GetOwnerDefNode(objSegmentNode)
        strPseudo = LCase(Trim(rpU.GetChildNdText(objOwnerDefElm, "pseudo")))
        If strPseudo = "none" Or strPseudo = "" Then
            strDefType = objOwnerDefElm.nodeName
            GetDbOwnerDefName = rpU.GetChildNdText(objOwnerDefElm, "view-of")
            If GetDbOwnerDefName = "" Then GetDbOwnerDefName = rpU.GetChildNdText(objOwnerDefElm, "name")
        End If

    End Function
    Public Function GetOwnerDefName(ByRef objSegmentNode As MSXML2.IXMLDOMNode _
                                    , Optional ByRef strDefType As String = "" _
                                   ) As String
        '
        GetOwnerDefName = GetOwnerDefParametr(objSegmentNode, "name", strDefType)

    End Function
    ''' <summary>
    ''' Returns the text of the child named strParamName on an ElementDef, AreaDef, DocumentDef or
    ''' InterfaceDef found on the ancestor-or-self axis. strDefType receives that node's kind. A
    ''' missing node or an empty parameter name returns "".
    ''' </summary>
    Public Function GetOwnerDefParametr(ByRef objSegmentNode As MSXML2.IXMLDOMNode _
                                        , ByRef strParamName As String _
                                        , Optional ByRef strDefType As String = "" _
                                       ) As String
        Dim objOwnerDefElm   As MSXML2.IXMLDOMElement
        '
        GetOwnerDefParametr = ""
        If objSegmentNode Is Nothing Then Exit Function
        If strParamName = "" Then GoTo labExit

        objOwnerDefElm = objSegmentNode.selectSingleNode("ancestor-or-self::*[name()='ElementDef' or name()='AreaDef' or name()='DocumentDef' or name()='InterfaceDef']")
        If objOwnerDefElm Is Nothing Then GoTo labExit
        GetOwnerDefParametr = rpU.GetChildNdText(objOwnerDefElm, strParamName)
        strDefType = objOwnerDefElm.nodeName
labExit:
    End Function
    ''' <summary>
    ''' Reads the interface name from the segment's full XDS path. The 19 characters skipped are the
    ''' length of the marker InterfaceDef[name='.
    ''' </summary>
    Public Function GetOwnerInterfaceName(ByRef objSegmentNode As MSXML2.IXMLDOMNode) As String
        Dim strSegmentWay    As String
        Dim intNameIdx       As Integer
        '
        strSegmentWay = GetSegmentWayInXDS(objSegmentNode)
        intNameIdx = 0 + InStr(1, strSegmentWay, "InterfaceDef[name='")
        GetOwnerInterfaceName = GetFirstName(Mid(strSegmentWay, intNameIdx + 19))
    End Function
    ''' <summary>
    ''' The predicate accepts any element whose name ends in "Def" with text before it, such as
    ''' DocumentDef, AreaDef, ElementDef or InterfaceDef. [1] on the reverse axis picks the nearest
    ''' one, including the node itself. A node without a parent, such as a detached node, returns
    ''' Nothing.
    ''' </summary>
    Public Function GetOwnerDefNode(ByRef objSegmentNode As MSXML2.IXMLDOMNode _
                                    , Optional ByVal blnSkipSelfDefn As Boolean = False _
                                   ) As MSXML2.IXMLDOMNode
        '
        GetOwnerDefNode = Nothing
        If objSegmentNode Is Nothing Then Exit Function
        If objSegmentNode.parentNode Is Nothing Then GoTo labExit

        GetOwnerDefNode = objSegmentNode.selectSingleNode("ancestor-or-self::*[contains(name(), 'Def') and substring-before(name(), 'Def')!='' and substring-after(name(), 'Def')=''][1]")
labExit:
    End Function
    ''' <summary>
    ''' Decides whether a segment supplies its own data. It does when its source starts with "own".
    ''' With an empty source, it does not if the parent area has xref-to-service, and it does if the
    ''' parent is not an area or has no xsource-way. Any other non-empty source gives False. Missing
    ''' attributes arrive as DBNull, which is why IsDBNull is tested.
    ''' </summary>
    Public Function HasSegmentOwnSource(ByRef objSegmentNode As MSXML2.IXMLDOMNode) As Boolean
        Dim objSegmElm       As MSXML2.IXMLDOMElement
        Dim strSource        As String
        Dim strXSource       As String
        Dim objParElm        As MSXML2.IXMLDOMElement
        Dim strServRef       As String
        '
        objSegmElm = objSegmentNode
        objParElm = objSegmentNode.parentNode
        If IsDBNull(objSegmElm.getAttribute("source")) Then strSource = "" Else strSource = objSegmElm.getAttribute("source")
        If objParElm.nodeName <> "area" Then strXSource = "none" Else If IsDBNull(objParElm.getAttribute("xsource-way")) Then strXSource = "none" Else strXSource = objParElm.getAttribute("xsource-way")
        If objParElm.nodeName <> "area" Then strServRef = "none" Else If IsDBNull(objParElm.getAttribute("xref-to-service")) Then strServRef = "none" Else strServRef = objParElm.getAttribute("xref-to-service")
        strSource = rpU.RemoveAllSpaces(strSource)
        If Left(strSource, 3) = "own" Then
            HasSegmentOwnSource = True
        ElseIf strServRef <> "none" And strSource = "" Then
            HasSegmentOwnSource = False
        ElseIf strXSource = "none" And strSource = "" Then
            HasSegmentOwnSource = True
        Else
            HasSegmentOwnSource = False
        End If

    End Function
    Public Function ConvertReferenceToXDSPath(ByRef strReference As String _
                                              , Optional ByRef blnIsDashValidStep As Boolean = False _
                                              , Optional ByRef blnNotIncludeFirstStepOnRelativeRef As Boolean = False _
                                             ) As String
        Dim strStepsArr()    As String
        Dim strStep          As String
        Dim i                As Short
        Dim intColonIdx      As Short
        Dim strSkippedChars  As String
        '
        ConvertReferenceToXDSPath = ""
        If IsNothing(blnIsDashValidStep) Then blnIsDashValidStep = False
        If IsNothing(blnNotIncludeFirstStepOnRelativeRef) Then blnNotIncludeFirstStepOnRelativeRef = False
        If strReference = "" Then
            ConvertReferenceToXDSPath = ""
            Exit Function
        End If

        strSkippedChars = strReference
        If InStr(1, strSkippedChars, " ") > 0 Then _
            strSkippedChars = rpU.RemoveAllSpaces(strSkippedChars)
        strStepsArr = Split(strSkippedChars, "/")
        ' An empty or "::" first step marks an absolute reference. The loop's leading "/" then
        ' starts the path at the root.
        If strStepsArr(0) = "" Or strStepsArr(0) = "::" Then
            ConvertReferenceToXDSPath = ""
            strStepsArr(0) = ""
        ElseIf Len(strStepsArr(0)) < 3 Then
            If Not blnNotIncludeFirstStepOnRelativeRef _
            Then ConvertReferenceToXDSPath = strStepsArr(0)
        Else
            If rpU.IsCharacterLetter(strStepsArr(0), False, True, rpSettings.AppSettings.SyntaxNamesCapitalLetters) Then
                If Not blnNotIncludeFirstStepOnRelativeRef _
                Then ConvertReferenceToXDSPath = "./*[@name='" & strStepsArr(0) & "']"
            ElseIf strStepsArr(0) = "-" And blnIsDashValidStep Then
                If Not blnNotIncludeFirstStepOnRelativeRef Then ConvertReferenceToXDSPath = "./-"
            Else
                ConvertReferenceToXDSPath = ""
                Exit Function
            End If
        End If

        intColonIdx = 0
        ' intColonIdx counts steps, so index 0, the first step already handled above, is skipped.
        ' Names go through GetFirstName, which drops characters a name may not contain. An
        ' unrecognised step contributes only its separator.
        For i = 0 To UBound(strStepsArr)
            strStep = strStepsArr(i)
            If blnNotIncludeFirstStepOnRelativeRef And intColonIdx = 1 Then
                strSkippedChars = ""
            Else
                strSkippedChars = "/"
            End If
            If intColonIdx > 0 Then
                If rpU.IsCharacterLetter(strStep, False, True, rpSettings.AppSettings.SyntaxNamesCapitalLetters) Then
                    ConvertReferenceToXDSPath = ConvertReferenceToXDSPath & strSkippedChars & "*[@name='" & GetFirstName(strStep) & "']"
                ElseIf strStep = "." Or strStep = ".." Or strStep = "*" Then
                    ConvertReferenceToXDSPath = ConvertReferenceToXDSPath & strSkippedChars & strStep
                ElseIf strStep = "-" And blnIsDashValidStep Then
                    ConvertReferenceToXDSPath = ConvertReferenceToXDSPath & strSkippedChars & strStep
                Else
                    ConvertReferenceToXDSPath = ConvertReferenceToXDSPath & strSkippedChars
                End If
            End If
            intColonIdx = intColonIdx + 1
        Next

        If blnNotIncludeFirstStepOnRelativeRef Then If Left(ConvertReferenceToXDSPath, 1) <> "/" And ConvertReferenceToXDSPath <> "" Then ConvertReferenceToXDSPath = "/" & ConvertReferenceToXDSPath
        If Right(ConvertReferenceToXDSPath, 1) = strSkippedChars Then ConvertReferenceToXDSPath = Left(ConvertReferenceToXDSPath, Len(ConvertReferenceToXDSPath) - 1)
        '
    End Function
    ''' <summary>
    ''' Resolves a slash reference inside an external DocumentDef and returns the matching segment,
    ''' or Nothing on any failed step. An absolute reference starts at the definition's content. A
    ''' relative one starts at objExtSgmForRelate, which must be an area or element. strRef is
    ''' trimmed in place for the caller.
    ''' </summary>
    Public Function SelectExternalSegment(ByRef strRef As String _
                                          , ByRef objExtDocDefElem As MSXML2.IXMLDOMElement _
                                          , ByRef objFromMappToAppElem As MSXML2.IXMLDOMElement _
                                          , Optional ByRef objExtSgmForRelate As MSXML2.IXMLDOMElement = Nothing _
                                         ) As MSXML2.IXMLDOMElement
        Dim arrRefList()     As String
        Dim blnPrefEnded     As Boolean
        Dim intNspDelim      As Integer
        Dim objNestedSegm    As MSXML2.IXMLDOMElement
        Dim objAttribute     As MSXML2.IXMLDOMElement
        Dim lngStepIdx       As Short
        Dim objXmlns         As MSXML2.IXMLDOMElement
        Dim strExtNsp        As String
        Dim strNspFromAttr   As String
        Dim strNspFromSubElm As String
        Dim strPrefixNsp     As String
        Dim strDefaultNsp    As String
        Dim strCurrNsp       As String
        '
        SelectExternalSegment = Nothing
        objAttribute = Nothing
        strNspFromSubElm = ""
        strPrefixNsp = ""
        strDefaultNsp = ""
        strCurrNsp = ""
        strRef = Trim(strRef)
        If strRef = "" Then
        Else
            If objExtDocDefElem Is Nothing Or objFromMappToAppElem Is Nothing Then GoTo labExit
            arrRefList = Split(strRef, "/")
            If arrRefList(0) = "" And UBound(arrRefList) < 1 Then GoTo labExit

            If arrRefList(0) = "" Then
                If objExtDocDefElem.nodeName <> "DocumentDef" Then GoTo labExit
                objNestedSegm = objExtDocDefElem.selectSingleNode("content")
                lngStepIdx = 1
            Else
                If objExtSgmForRelate Is Nothing Then GoTo labExit
                objNestedSegm = objExtSgmForRelate
                Select Case objNestedSegm.nodeName
                    Case "area", "element"
                    Case Else
                        GoTo labExit
                End Select
            End If

            ' The MTA's default namespace is the uri of its xml-ns with an empty name. Unprefixed
            ' steps are resolved through it.
            strExtNsp = rpU.GetChildNdAttr(objFromMappToAppElem, "xml-ns[@name='']", "uri")
            '
            For lngStepIdx = lngStepIdx To UBound(arrRefList)
                If arrRefList(lngStepIdx) = "." Then
                ElseIf arrRefList(lngStepIdx) = ".." Then
                    objNestedSegm = objNestedSegm.parentNode
                Else
                    intNspDelim = InStr(1, arrRefList(lngStepIdx), ":")
                    ' A colon at the first or last position of a step has no prefix or no local
                    ' name, so the reference is rejected.
                    If intNspDelim = 1 Or intNspDelim = Len(arrRefList(lngStepIdx)) Then GoTo labExit
                    If intNspDelim > 0 Then
                        '
                        If strNspFromSubElm <> Left(arrRefList(lngStepIdx), intNspDelim - 1) Then
                            strNspFromSubElm = Left(arrRefList(lngStepIdx), intNspDelim - 1)
                            strNspFromAttr = rpU.GetChildNdAttr(objFromMappToAppElem, "xml-ns[@name='" & strNspFromSubElm & "']", "uri")
                            If strNspFromAttr = "" Then GoTo labExit
                            objXmlns = objExtDocDefElem.selectSingleNode("xml-ns[@uri='" & strNspFromAttr & "']")
                            If objXmlns Is Nothing Then GoTo labExit
                            strPrefixNsp = rpU.GetAttribute(objXmlns, "name")
                        End If
                        strCurrNsp = strPrefixNsp
                    Else
                        ' An unprefixed step first tries an attribute-kind child without
                        ' namespace. Only when none exists is the default namespace applied.
                        objAttribute = objNestedSegm.selectSingleNode("*[@name='" & arrRefList(lngStepIdx) & "' and @node='attribute' and not(@nsp[.!=''])]")
                        If objAttribute Is Nothing Then
                            ' The default prefix is looked up once per call; blnPrefEnded then
                            ' reuses it. Without a default namespace, only children with no nsp
                            ' match.
                            If strExtNsp <> "" And Not blnPrefEnded Then
                                objXmlns = objExtDocDefElem.selectSingleNode("xml-ns[@uri='" & strExtNsp & "']")
                                '
                                If objXmlns Is Nothing Then GoTo labExit
                                strDefaultNsp = rpU.GetAttribute(objXmlns, "name")
                                strCurrNsp = strDefaultNsp
                                blnPrefEnded = True
                            ElseIf strExtNsp <> "" Then
                                strCurrNsp = strDefaultNsp
                            Else
                                strCurrNsp = ""
                            End If
                        End If
                    End If

                    If Not objAttribute Is Nothing Then
                        objNestedSegm = objAttribute
                        objAttribute = Nothing
                    ElseIf intNspDelim = 0 Then
                        objNestedSegm = objNestedSegm.selectSingleNode("*[@name='" & arrRefList(lngStepIdx) & "' and " _
                                                                                             & IIf(strCurrNsp = "", "not(@nsp[.!=''])", "@nsp='" & strCurrNsp & "'") _
                                                                                             & "]")
                    Else
                        objNestedSegm = objNestedSegm.selectSingleNode("*[@name='" & Mid(arrRefList(lngStepIdx), intNspDelim + 1) & "' and " _
                                                                                                & IIf(strCurrNsp = "", "not(@nsp[.!=''])", "@nsp='" & strCurrNsp & "'") _
                                                                                                & "]")
                    End If
                    If objNestedSegm Is Nothing Then GoTo labExit
                End If
            Next
            SelectExternalSegment = objNestedSegm
        End If
labExit:
    End Function
    Public Function ConvertSimpRefToXDSPath(ByRef strReference As String, Optional ByVal blnAreasOnly As Boolean = False) As String

        ConvertSimpRefToXDSPath = ""
        If strReference = "" Then Exit Function
        If Left(strReference, 3) = "::/" Then strReference = Mid(strReference, 3)
        ConvertSimpRefToXDSPath = Join(Split(strReference, "/"), "']/" & IIf(blnAreasOnly, "area", "*") & "[@name='")
        ' The join puts "']" before the first name. Dropping the first two characters removes it
        ' for input that starts with "/", and the final "']" closes the last step.
        ConvertSimpRefToXDSPath = Mid(ConvertSimpRefToXDSPath, 3) & "']"

    End Function
    Public Function ConvertXDSPathToReference(ByVal strXDSPath As String) As String
        Dim arrStepsList()   As String
        Dim strValue         As String
        Dim lngStepIdx       As Short
        Dim intIdx           As Short
        '
        ConvertXDSPathToReference = ""
        '
        intIdx = InStr(1, strXDSPath, "area[", vbTextCompare)
        Do While intIdx > 0
            strXDSPath = Left(strXDSPath, intIdx - 1) & "*" & Mid(strXDSPath, intIdx + 4)
            ' The search restarts at the same position, because the replacement made the text
            ' shorter and the next match may now begin there.
            intIdx = InStr(intIdx, strXDSPath, "area[", vbTextCompare)
        Loop
        intIdx = InStr(1, strXDSPath, "element[", vbTextCompare)
        Do While intIdx > 0
            strXDSPath = Left(strXDSPath, intIdx - 1) & "*" & Mid(strXDSPath, intIdx + 7)
            intIdx = InStr(intIdx, strXDSPath, "element[", vbTextCompare)
        Loop
        intIdx = InStr(1, strXDSPath, "select[", vbTextCompare)
        Do While intIdx > 0
            strXDSPath = Left(strXDSPath, intIdx - 1) & "*" & Mid(strXDSPath, intIdx + 6)
            intIdx = InStr(intIdx, strXDSPath, "select[", vbTextCompare)
        Loop
        intIdx = InStr(1, strXDSPath, "option[", vbTextCompare)
        ' Length intIdx-2 also drops the "/" before the option or action step, so the reference
        ' ends at the preceding segment.
        If intIdx > 0 Then strXDSPath = Mid(strXDSPath, 1, intIdx - 2)
        intIdx = InStr(1, strXDSPath, "action[", vbTextCompare)
        If intIdx > 0 Then strXDSPath = Mid(strXDSPath, 1, intIdx - 2)

        If strXDSPath = "" Then Exit Function

        arrStepsList = Split(strXDSPath, "*[@name='")
        strValue = arrStepsList(0)


        For lngStepIdx = 1 To UBound(arrStepsList)
            strValue = strValue & rpU.SubstrBefore(arrStepsList(lngStepIdx), "'") & Mid(rpU.SubstrBetween(arrStepsList(lngStepIdx), "'"), 2)
        Next
        ConvertXDSPathToReference = strValue
        '
    End Function

    Public Function GetSegmentWayInDocument(ByRef objSegmentNode As MSXML2.IXMLDOMNode) As String

        Dim objRefNode       As MSXML2.IXMLDOMNode
        Dim objSegmElm       As MSXML2.IXMLDOMElement
        Dim objRefElem       As MSXML2.IXMLDOMElement
        '
        objSegmElm = objSegmentNode
        GetSegmentWayInDocument = "/" & objSegmentNode.nodeName & "[@name='" & objSegmElm.getAttribute("name") & "']"

        objRefNode = objSegmentNode.parentNode
        objRefElem = objRefNode

        Do While Not (objRefNode.nodeName = "content" Or objRefNode.nodeName = "services")
            GetSegmentWayInDocument = "/" & objRefNode.nodeName & "[@name='" & objRefElem.getAttribute("name") & "']" & GetSegmentWayInDocument
            objRefNode = objRefNode.parentNode
            objRefElem = objRefNode
        Loop
    End Function
    ''' <summary>
    ''' Joins the label attributes from the topmost segment below content or services down to this
    ''' one, separated by " - ". Option Strict Off lets the attribute values, returned as Object, be
    ''' joined with +.
    ''' </summary>
    Public Function GetSegmentLabelPath(ByRef objSegmElm As MSXML2.IXMLDOMElement) As String
        Dim objRefElm        As MSXML2.IXMLDOMElement
        '
        GetSegmentLabelPath = objSegmElm.getAttribute("label")
        objRefElm = objSegmElm.parentNode
        Do While Not (objRefElm.nodeName = "content" Or objRefElm.nodeName = "services")
            GetSegmentLabelPath = objRefElm.getAttribute("label") + " - " + GetSegmentLabelPath
            objRefElm = objRefElm.parentNode
        Loop
    End Function
    ''' <summary>
    ''' Builds "/outer/inner" from the chain of nested DocGroup elements, stopping at the first
    ''' ancestor of another kind. A Nothing group returns "".
    ''' </summary>
    Public Function GetGroupReference(ByRef objGroupElm As MSXML2.IXMLDOMElement) As String
        Dim objActElm        As MSXML2.IXMLDOMElement
        '
        GetGroupReference = ""
        If objGroupElm Is Nothing Then
        Else
            objActElm = objGroupElm
            Do While objActElm.nodeName = "DocGroup"
                GetGroupReference = "/" & rpU.GetAttribute(objActElm, "name") & GetGroupReference
                objActElm = objActElm.parentNode
            Loop
        End If
    End Function
    ''' <summary>
    ''' Returns the segment's slash reference from below content, interface, services or XDS. For
    ''' example, area "orders" holding element "qty" gives "/orders/qty". Structural nodes and any
    ''' node whose name ends in Def return "".
    ''' </summary>
    Public Function GetSegmentReferenceInDocument(ByRef objSegmentElm As MSXML2.IXMLDOMElement) As String
        Dim objXDSElm        As MSXML2.IXMLDOMElement
        '
        GetSegmentReferenceInDocument = ""
        If objSegmentElm Is Nothing Then
        ElseIf objSegmentElm.nodeName = "content" Or objSegmentElm.nodeName = "interface" Or objSegmentElm.nodeName = "services" Or Right(objSegmentElm.nodeName, 3) = "Def" Then
        Else
            GetSegmentReferenceInDocument = "/" & objSegmentElm.getAttribute("name")

            objXDSElm = objSegmentElm.parentNode

            Do While Not (objXDSElm.nodeName = "content" Or objXDSElm.nodeName = "interface" Or objXDSElm.nodeName = "services" Or objXDSElm.nodeName = "XDS")
                GetSegmentReferenceInDocument = "/" & objXDSElm.getAttribute("name") & GetSegmentReferenceInDocument
                objXDSElm = objXDSElm.parentNode
            Loop

        End If
    End Function
    ''' <summary>
    ''' Same walk as GetSegmentReferenceInDocument, but each step carries a namespace prefix. With
    ''' objMtaElem, the prefix is the MTA's, from GetMtaNameOfExtSegm. Without it, the step's own
    ''' nsp is used, so nsp "e" gives "/e:Order/e:Line".
    ''' </summary>
    Public Function GetSegmentReferenceInExtDoc(ByRef objSegmentElm As MSXML2.IXMLDOMElement, Optional ByRef objMtaElem As MSXML2.IXMLDOMElement = Nothing) As String
        Dim objXDSElm        As MSXML2.IXMLDOMElement
        Dim strNsp           As String
        Dim blnUseMta        As Boolean
        Dim objOwnerDefNode  As MSXML2.IXMLDOMElement
        '
        objOwnerDefNode = Nothing
        GetSegmentReferenceInExtDoc = ""
        If IsNothing(objMtaElem) Then objMtaElem = Nothing
        If Not objMtaElem Is Nothing Then
            ' The owner definition is found once and passed to every GetMtaNameOfExtSegm call,
            ' instead of being searched again for each step.
            objOwnerDefNode = GetOwnerDefNode(objSegmentElm)
            blnUseMta = True
        End If

        If objSegmentElm Is Nothing Then
        ElseIf objSegmentElm.nodeName = "content" Or objSegmentElm.nodeName = "interface" Or objSegmentElm.nodeName = "services" Or Right(objSegmentElm.nodeName, 3) = "Def" Then
        Else
            If blnUseMta Then
                GetSegmentReferenceInExtDoc = "/" & GetMtaNameOfExtSegm(objSegmentElm, objMtaElem, objOwnerDefNode)
            Else
                strNsp = rpU.GetAttribute(objSegmentElm, "nsp")
                GetSegmentReferenceInExtDoc = "/" & strNsp & IIf(strNsp = "", "", ":") & objSegmentElm.getAttribute("name")
            End If

            objXDSElm = objSegmentElm.parentNode

            Do While Not (objXDSElm.nodeName = "content" Or objXDSElm.nodeName = "interface" Or objXDSElm.nodeName = "services" Or objXDSElm.nodeName = "XDS")
                If blnUseMta Then
                    GetSegmentReferenceInExtDoc = "/" & GetMtaNameOfExtSegm(objXDSElm, objMtaElem, objOwnerDefNode) & GetSegmentReferenceInExtDoc
                Else
                    strNsp = rpU.GetAttribute(objXDSElm, "nsp")
                    GetSegmentReferenceInExtDoc = "/" & strNsp & IIf(strNsp = "", "", ":") & objXDSElm.getAttribute("name") & GetSegmentReferenceInExtDoc
                End If
                objXDSElm = objXDSElm.parentNode
            Loop
        End If
    End Function
    Public Function GetUriByNspInExtDef(ByRef objElmExtDef As MSXML2.IXMLDOMElement, ByRef strNsPrefix As String) As String
        GetUriByNspInExtDef = rpU.GetChildNdAttr(objElmExtDef, "xml-ns[@name='" & strNsPrefix & "']", "uri")
    End Function
    ''' <summary>
    ''' Builds the segment's reference with the MTA's prefixes by translating each step's external
    ''' nsp prefix through the shared uri. Steps without nsp take the MTA prefix for the external
    ''' definition's default namespace. The walk includes the segment itself and stops at content,
    ''' which must exist above it.
    ''' </summary>
    Public Function GetExtSegmentRefInDoc(ByRef objExtSegmentElm As MSXML2.IXMLDOMElement _
                                          , ByRef objOwnerMTAElem As MSXML2.IXMLDOMElement _
                                          , ByRef objExtDefElem As MSXML2.IXMLDOMElement _
                                         ) As String
        Dim objXDSElm        As MSXML2.IXMLDOMElement
        Dim strDefUri        As String
        Dim strPrevUri       As String
        Dim strCurrPref      As String
        Dim strInDefPrefix   As String
        Dim strInMTAPrefix   As String
        Dim strInMTAPrefPrev As String
        '
        strPrevUri = ""
        strInMTAPrefix = ""
        strInMTAPrefPrev = ""
        GetExtSegmentRefInDoc = ""
        If objExtSegmentElm Is Nothing Or objExtDefElem Is Nothing Or objOwnerMTAElem Is Nothing Then
        ElseIf objExtSegmentElm.nodeName = "content" Or Right(objExtSegmentElm.nodeName, 3) = "Def" Then
        Else
            strDefUri = rpU.GetAttribute(objExtDefElem.selectSingleNode("xml-ns[@name='']"), "uri")
            strInMTAPrefix = rpU.GetAttribute(objOwnerMTAElem.selectSingleNode("xml-ns[@uri='" & strDefUri & "']"), "name")

            objXDSElm = objExtSegmentElm
            Do While objXDSElm.nodeName <> "content"

                strInDefPrefix = rpU.GetAttribute(objXDSElm, "nsp")

                If strInDefPrefix = "" Then
                    strCurrPref = strInMTAPrefix
                ElseIf strInDefPrefix = strPrevUri Then
                    strCurrPref = strInMTAPrefPrev
                Else
                    strDefUri = rpU.GetAttribute(objExtDefElem.selectSingleNode("xml-ns[@name='" & strInDefPrefix & "']"), "uri")
                    strInMTAPrefPrev = rpU.GetAttribute(objOwnerMTAElem.selectSingleNode("xml-ns[@uri='" & strDefUri & "']"), "name")
                    strCurrPref = strInMTAPrefPrev
                    strPrevUri = strInDefPrefix
                End If
                GetExtSegmentRefInDoc = "/" & strCurrPref & IIf(strCurrPref = "", "", ":") & objXDSElm.getAttribute("name") & GetExtSegmentRefInDoc

                objXDSElm = objXDSElm.parentNode
            Loop
        End If
    End Function
    ''' <summary>
    ''' Joins the short attributes from the topmost segment down to this one with "_", for example
    ''' "ord_ln_qt". Structural and Def nodes return "".
    ''' </summary>
    Public Function GetSegmentShortBranch(ByRef objSegmentElm As MSXML2.IXMLDOMElement) As String
        Dim objXDSElm        As MSXML2.IXMLDOMElement
        '
        GetSegmentShortBranch = ""
        If objSegmentElm Is Nothing Then
        ElseIf objSegmentElm.nodeName = "content" Or objSegmentElm.nodeName = "services" Or Right(objSegmentElm.nodeName, 3) = "Def" Then
        Else
            GetSegmentShortBranch = rpU.GetAttribute(objSegmentElm, "short")

            objXDSElm = objSegmentElm.parentNode

            Do While Not objXDSElm.nodeName = "content" And Not objXDSElm.nodeName = "services" And Not objXDSElm.nodeName = "XDS"
                GetSegmentShortBranch = rpU.GetAttribute(objXDSElm, "short") & "_" & GetSegmentShortBranch
                objXDSElm = objXDSElm.parentNode
            Loop
        End If


    End Function
    ''' <summary>
    ''' Builds an absolute XPath to any node in an XDS document. Segments below a definition are
    ''' identified by name, file-name, purpose or document. Definition nodes are identified by their
    ''' name child. Nodes above a definition are plain, except Definition_Group, which carries its
    ''' idx.
    ''' </summary>
    Public Function GetSegmentWayInXDS(ByRef objSegmentNode As MSXML2.IXMLDOMNode) As String
        Dim objXDSElm        As MSXML2.IXMLDOMElement
        Dim strAttrName      As String
        Dim strDefName       As String
        Dim blnElmAfterDef   As Boolean

        GetSegmentWayInXDS = ""
        If objSegmentNode Is Nothing Then
        ElseIf objSegmentNode.nodeType = MSXML2.DOMNodeType.NODE_DOCUMENT Then

        Else
            objXDSElm = objSegmentNode

            ' The climb stops at the XDS element or at a child of the document root. The root
            ' element's name is then prefixed, giving for example
            ' "/XDS/Final_Definitions/Definition_Group[@idx='O']/DocumentDef[name='Order']/content/area[@name='a']".
            Do While Not (objXDSElm.nodeName = "XDS" Or objXDSElm.parentNode.nodeName = "#document")

                If Right(objXDSElm.nodeName, 3) = "Def" Then

                    strDefName = rpU.GetChildNdText(objXDSElm, "name")

                    GetSegmentWayInXDS = "/" & objXDSElm.nodeName & IIf(strDefName <> "", "[name='" & strDefName & "']", "") & GetSegmentWayInXDS
                    blnElmAfterDef = True
                ElseIf blnElmAfterDef Then

                    If objXDSElm.nodeName = "Definition_Group" And Not IsDBNull(objXDSElm.getAttribute("idx")) Then
                        GetSegmentWayInXDS = "/" & objXDSElm.nodeName & "[@idx='" & objXDSElm.getAttribute("idx") & "']" & GetSegmentWayInXDS
                    Else
                        GetSegmentWayInXDS = "/" & objXDSElm.nodeName & GetSegmentWayInXDS
                    End If

                Else
                    If Not IsDBNull(objXDSElm.getAttribute("name")) Then
                        strAttrName = "[@name='" & objXDSElm.getAttribute("name") & "']"
                    ElseIf Not IsDBNull(objXDSElm.getAttribute("file-name")) Then
                        strAttrName = "[@file-name='" & objXDSElm.getAttribute("file-name") & "']"
                    ElseIf Not IsDBNull(objXDSElm.getAttribute("purpose")) Then
                        strAttrName = "[@purpose='" & objXDSElm.getAttribute("purpose") & "']"
                    ElseIf Not IsDBNull(objXDSElm.getAttribute("document")) Then
                        strAttrName = "[document='" & objXDSElm.getAttribute("document") & "']"
                    Else
                        strAttrName = ""
                    End If
                    GetSegmentWayInXDS = "/" & objXDSElm.nodeName & strAttrName & GetSegmentWayInXDS
                End If

                objXDSElm = objXDSElm.parentNode
            Loop

            GetSegmentWayInXDS = "/" & objSegmentNode.ownerDocument.documentElement.nodeName & GetSegmentWayInXDS

        End If
    End Function
    ''' <summary>
    ''' Builds the XPath of an instruction node up to XDS. Definition nodes are identified by their
    ''' name child and actions by their name attribute. All other nodes use the predicate from
    ''' GetMainInstructionAttribute. A definition without a name child, or a missing XDS ancestor,
    ''' makes the walk raise.
    ''' </summary>
    Public Function GetInstructionWayInXDS(ByRef objInstructionNode As MSXML2.IXMLDOMNode) As String
        Dim objXDSElm        As MSXML2.IXMLDOMElement
        Dim strDefName       As String
        Dim blnElmAfterDef   As Boolean
        '
        GetInstructionWayInXDS = ""
        objXDSElm = objInstructionNode
        Do While objXDSElm.nodeName <> "XDS"
            If Right(objXDSElm.nodeName, 3) = "Def" Then
                strDefName = objXDSElm.selectSingleNode("./name").text
                GetInstructionWayInXDS = "/" & objXDSElm.nodeName & "[name='" & strDefName & "']" & GetInstructionWayInXDS
                blnElmAfterDef = True
            ElseIf objXDSElm.nodeName = "action" Then
                strDefName = objXDSElm.selectSingleNode("./@name").text
                GetInstructionWayInXDS = "/" & objXDSElm.nodeName & "[@name='" & strDefName & "']" & GetInstructionWayInXDS
            Else
                GetInstructionWayInXDS = "/" & objXDSElm.nodeName & GetMainInstructionAttribute(objXDSElm) & GetInstructionWayInXDS
            End If

            objXDSElm = objXDSElm.parentNode
        Loop
        GetInstructionWayInXDS = "/XDS" & GetInstructionWayInXDS
    End Function
    Public Function GetMainInstructionAttribute(ByRef objInstrElement As MSXML2.IXMLDOMElement) As String
        Dim strNodeName As String = objInstrElement.nodeName
        On Error GoTo labExcept
        Select Case strNodeName
            Case "call-action", "argument", "variable", "function"
                Return "[@name=""" & objInstrElement.getAttribute("name") & """]"
            Case "when", "if"
                Return "[@test=""" & objInstrElement.getAttribute("test") & """]"
            Case "for"
                Return "[@variable=""" & objInstrElement.getAttribute("variable") & """ and @test=""" & objInstrElement.getAttribute("test") & """]"
            Case "value-of", "return-value", "then", "else"
                Return GetInstrValueAttribute(objInstrElement, True)
            Case "with-context", "set-value", "for-each"
                Return "[@select=""" & objInstrElement.getAttribute("select") & """]"
        End Select
        Return ""
labExcept:
        Return ""
    End Function
    Public Function GetInstrValueAttribute(ByRef objInstrElement As MSXML2.IXMLDOMElement, ByRef blnGetAll As Boolean) As String
        Dim lngIdx           As Short
        Dim arrPrimAttrList() As String
        Dim strValue         As String
        Dim blnAttrExist     As Boolean
        '
        GetInstrValueAttribute = ""
        arrPrimAttrList = Split("select,value,variable,count", ",")
        blnAttrExist = False
        For lngIdx = 0 To UBound(arrPrimAttrList) - 1
            On Error GoTo labNext
            strValue = rpU.GetAttribute(objInstrElement, arrPrimAttrList(lngIdx))
            If Not blnAttrExist Then
                GetInstrValueAttribute = "[@" & arrPrimAttrList(lngIdx) & "=""" & strValue & """"
                blnAttrExist = True
                If Not blnGetAll Then Exit For
            Else
                GetInstrValueAttribute = GetInstrValueAttribute & " and @" & arrPrimAttrList(lngIdx) & "=""" & strValue & """"
            End If
labNext:
        Next
        If blnAttrExist Then GetInstrValueAttribute = GetInstrValueAttribute & "]"
        '
    End Function
    ''' <summary>
    ''' Column alignment from the first four letters of a data type: bool, time and dttm are
    ''' centered, numb and curr are right-aligned, and every other type is left-aligned. The test
    ''' ignores case.
    ''' </summary>
    Public Function GetAlignByDType(ByRef strDType As String) As String
        Dim strSample        As String
        '
        strSample = Left(strDType, 4)
        If strSample = "bool" Or strSample = "time" Or strSample = "dttm" _
        Then
            GetAlignByDType = "center"
        ElseIf strSample = "numb" Or strSample = "curr" _
            Then
            GetAlignByDType = "right"
        Else
            GetAlignByDType = "left"
        End If
        '
    End Function
    ''' <summary>
    ''' Column width from a field type whose first number starts at position 5, after the three
    ''' letters and "(". For example, "txf(12,...)" gives 120 and "txf(25,...)" gives 250, capped at
    ''' 200, while "drd(8)" gives 80. img uses its first number unscaled. An unknown kind returns 0,
    ''' and a non-numeric size makes CShort raise.
    ''' </summary>
    Public Function GetColWidthByFType(ByRef strFType As String) As Short
        Dim strSample        As String
        '
        strSample = Left(strFType, 3)
        If strSample = "txf" Then
            GetColWidthByFType = CShort(Mid(strFType, 5, InStr(5, strFType, ",") - 5)) * 10
            If GetColWidthByFType > 200 Then GetColWidthByFType = 200
        ElseIf strSample = "txa" _
            Then
            GetColWidthByFType = 200
        ElseIf strSample = "drd" _
            Then
            GetColWidthByFType = CShort(Mid(strFType, 5, InStr(5, strFType, ")") - 5)) * 10
            If GetColWidthByFType > 200 Then GetColWidthByFType = 200
        ElseIf strSample = "chb" _
            Then
            GetColWidthByFType = 40
        ElseIf strSample = "chd" _
            Then
            GetColWidthByFType = 90
        ElseIf strSample = "img" _
            Then
            GetColWidthByFType = CShort(Mid(strFType, 5, InStr(5, strFType, ",") - 5))
        End If
        '
    End Function
    ''' <summary>
    ''' A missing attribute arrives from getAttribute as DBNull. Both that case and an empty value
    ''' count as "no value".
    ''' </summary>
    Public Function HasElementNonEmptyAttribute(ByRef objElement As MSXML2.IXMLDOMElement, ByRef strAttributeName As String) As Boolean
        '
        If IsDBNull(objElement.getAttribute(strAttributeName)) Then
            HasElementNonEmptyAttribute = False
        ElseIf objElement.getAttribute(strAttributeName) = "" Then
            HasElementNonEmptyAttribute = False
        Else
            HasElementNonEmptyAttribute = True
        End If
        '
    End Function
    ''' <summary>
    ''' Extracts the first valid name from text. Characters are skipped until one passes
    ''' rpU.IsCharacterLetter. Letters, digits, and "-" or "_" when the settings allow them are then
    ''' collected, stopping at any other character. For example, "'ab-c1']" gives "ab-c1" when
    ''' dashes are valid.
    ''' </summary>
    Public Function GetFirstName(ByRef strText As String) As String
        Dim lngIdx           As Short
        Dim strChar          As String
        Dim intAscii         As Short
        Dim blnNameBegun     As Boolean
        '
        GetFirstName = ""
        If strText = "" Then
            Exit Function
        End If
        For lngIdx = 1 To Len(strText)
            strChar = Mid(strText, lngIdx, 1)
            intAscii = Asc(strChar)
            If Not blnNameBegun Then
                If rpU.IsCharacterLetter(strChar _
                                         , False _
                                         , True _
                                         , rpSettings.AppSettings.SyntaxNamesCapitalLetters _
                                        ) _
                Then
                    blnNameBegun = True
                    GetFirstName = strChar
                End If
            ElseIf rpSettings.AppSettings.SyntaxNamesMaxLength <= Len(GetFirstName) Then
                Exit For
            ElseIf rpU.IsCharacterLetter(strChar _
                                         , False _
                                         , True _
                                         , rpSettings.AppSettings.SyntaxNamesCapitalLetters _
                                        ) _
            Then
                GetFirstName = GetFirstName & strChar
            ElseIf strChar = "-" And rpSettings.AppSettings.SyntaxNamesDashValid Then
                GetFirstName = GetFirstName & strChar
            ElseIf strChar = "_" And rpSettings.AppSettings.SyntaxNamesUnderscoreValid Then
                GetFirstName = GetFirstName & strChar
            ElseIf intAscii >= 48 And intAscii <= 57 Then
                GetFirstName = GetFirstName & strChar
            Else
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' Mirror of GetFirstName that scans from the end and prepends characters. For example,
    ''' "a/b/line" gives "line". Trailing characters that cannot start a name are skipped before
    ''' collecting begins.
    ''' </summary>
    Public Function GetLastName(ByRef strText As String) As String
        Dim lngIdx           As Short
        Dim strChar          As String
        Dim intAscii         As Short
        Dim blnNameBegun     As Boolean
        '
        GetLastName = ""
        If strText = "" Then
            Exit Function
        End If
        For lngIdx = Len(strText) To 1 Step -1
            strChar = Mid(strText, lngIdx, 1)
            intAscii = Asc(strChar)
            If blnNameBegun = False Then
                If rpU.IsCharacterLetter(strChar _
                                         , False _
                                         , True _
                                         , rpSettings.AppSettings.SyntaxNamesCapitalLetters _
                                        ) _
                Then
                    blnNameBegun = True
                    GetLastName = strChar
                End If
            ElseIf rpSettings.AppSettings.SyntaxNamesMaxLength <= Len(GetLastName) Then
                Exit For
            ElseIf rpU.IsCharacterLetter(strChar _
                                         , False _
                                         , True _
                                         , rpSettings.AppSettings.SyntaxNamesCapitalLetters _
                                        ) _
            Then
                GetLastName = strChar & GetLastName
            ElseIf strChar = "-" And rpSettings.AppSettings.SyntaxNamesDashValid Then
                GetLastName = strChar & GetLastName
            ElseIf strChar = "_" And rpSettings.AppSettings.SyntaxNamesUnderscoreValid Then
                GetLastName = strChar & GetLastName
            ElseIf intAscii >= 48 And intAscii <= 57 Then
                GetLastName = strChar & GetLastName
            Else
                Exit For
            End If
        Next

    End Function
    ''' <summary>
    ''' Returns 1 when some step of the segment's source path, other than "-", lands on a repeatable
    ''' segment, and 0 otherwise. Segments whose source is own or count always give 0. The
    ''' xsource-way steps after /content/ are walked from the content node, in parallel with the
    ''' slash steps of the third colon-separated field of source.
    ''' </summary>
    Public Function GetFirstSpecificLevel(ByRef objSegmentElement As MSXML2.IXMLDOMElement) As Short
        Dim objElement       As MSXML2.IXMLDOMElement
        Dim arrSteps()       As String
        Dim arrSourceSteps() As String
        Dim strAttribute     As String
        Dim intStepIdx       As Short
        '
        If Left(CStr(objSegmentElement.getAttribute("source")), 3) = "own" _
        Or Left(CStr(objSegmentElement.getAttribute("source")), 5) = "count" _
        Then
        Else
            strAttribute = CStr(objSegmentElement.getAttribute("xsource-way"))
            arrSteps = Split("/" & rpU.SubstrAfter(strAttribute, "/content/"), "/")
            objElement = objSegmentElement.selectSingleNode(rpU.SubstrBefore(strAttribute, "/content/") & "/content")

            strAttribute = CStr(objSegmentElement.getAttribute("source"))

            arrSourceSteps = Split(Split(strAttribute, ":")(2), "/")

            For intStepIdx = 1 To UBound(arrSourceSteps)
                objElement = objElement.selectSingleNode("./" & arrSteps(intStepIdx))
                If arrSourceSteps(intStepIdx) <> "-" And IsSegmentRepeatable(objElement) Then
                    GetFirstSpecificLevel = 1
                    Exit For
                End If
            Next
        End If
        '
    End Function
    ''' <summary>
    ''' Parses a comma list into three codes. An "r" prefix or suffix fills slot 0. An "s" suffix or
    ''' "d" prefix fills slot 1. An "e" prefix or suffix, or a bare number, fills slot 2. For
    ''' example, "r2,s3,5" gives 2, 3 and 5. Unset slots stay 0.
    ''' </summary>
    Public Function ReadSecrecyCode(ByRef strSecLevel As String) As Short()
        Dim intSecCode(2)    As Short
        Dim strSecList()     As String
        Dim lngIdx           As Integer
        Dim intSecCodeCand   As Short
        '
        intSecCode(0) = 0
        intSecCode(1) = 0
        intSecCode(2) = 0
        intSecCodeCand = 0
        strSecList = Split(strSecLevel, ",")
        For lngIdx = 0 To UBound(strSecList)
            If strSecList(lngIdx) = "" Then
            ElseIf Len(strSecList(lngIdx)) > 3 Then
                Exit For
            ElseIf IsNumeric(strSecList(lngIdx)) Then
                intSecCodeCand = CShort(strSecList(lngIdx))
                ' With StopOnDuplicateSecCode, a second value for a slot that is already filled
                ' stops parsing at that token. Without it, the later value overwrites. A code of 0
                ' never counts as filled.
                If intSecCode(2) <> 0 And rpSettings.AppSettings.StopOnDuplicateSecCode Then
                    Exit For
                End If
                intSecCode(2) = intSecCodeCand
            ElseIf Right(LCase(strSecList(lngIdx)), 1) = "r" Or Left(LCase(strSecList(lngIdx)), 1) = "r" Then
                intSecCodeCand = CShort(rpU.SelectOnlyDigits(strSecList(lngIdx), False, False, False))
                If intSecCode(0) <> 0 And rpSettings.AppSettings.StopOnDuplicateSecCode Then
                    Exit For
                End If
                intSecCode(0) = intSecCodeCand
            ElseIf Right(LCase(strSecList(lngIdx)), 1) = "s" Or Left(LCase(strSecList(lngIdx)), 1) = "d" Then
                intSecCodeCand = CShort(rpU.SelectOnlyDigits(strSecList(lngIdx), False, False, False))
                If intSecCode(1) <> 0 And rpSettings.AppSettings.StopOnDuplicateSecCode Then
                    Exit For
                End If
                intSecCode(1) = intSecCodeCand
            ElseIf Right(LCase(strSecList(lngIdx)), 1) = "e" Or Left(LCase(strSecList(lngIdx)), 1) = "e" Then
                intSecCodeCand = CShort(rpU.SelectOnlyDigits(strSecList(lngIdx), False, False, False))
                If intSecCode(2) <> 0 And rpSettings.AppSettings.StopOnDuplicateSecCode Then
                    Exit For
                End If
                intSecCode(2) = intSecCodeCand
            End If
        Next
        ReadSecrecyCode = intSecCode.Clone
    End Function
    ''' <summary>
    ''' True only for a DocumentDef whose pseudo child holds text other than "none", compared
    ''' trimmed and case-insensitive.
    ''' </summary>
    Public Function IsItPseudoDoc(ByRef objDefElem As MSXML2.IXMLDOMElement) As Boolean
        Dim strPseudo        As String
        '
        If objDefElem Is Nothing Then Exit Function
        If objDefElem.nodeName <> "DocumentDef" Then Exit Function
        strPseudo = LCase(Trim(rpU.GetChildNdText(objDefElem, "pseudo")))
        If strPseudo <> "none" Then
            If strPseudo <> "" Then
                IsItPseudoDoc = True
            End If
        End If
    End Function
    ''' <summary>
    ''' A database-backed definition is a DocumentDef placed directly in a Definition_Group, without
    ''' a view-of, whose pseudo child is empty or "none". Every other node gives False.
    ''' </summary>
    Public Function IsItDbDocDefElem(ByRef objDefElem As MSXML2.IXMLDOMElement) As Boolean
        Dim strPseudo        As String
        '
        If objDefElem Is Nothing Then Exit Function
        If objDefElem.nodeName <> "DocumentDef" Then Exit Function
        If objDefElem.parentNode.nodeName <> "Definition_Group" Then Exit Function
        If rpU.GetChildNdText(objDefElem, "view-of") <> "" Then Exit Function
        strPseudo = LCase(Trim(rpU.GetChildNdText(objDefElem, "pseudo")))
        If strPseudo = "none" Or strPseudo = "" Then
            IsItDbDocDefElem = True
        End If
    End Function
    Public Function GetSectionName(ByRef strSectionCode As String) As String
        ' Returns the trimmed text before the first colon, for example "main" from "main:1-3". The
        ' appended ":" makes Split yield an item even when there is no colon.
        GetSectionName = _
            Trim(Split(strSectionCode & ":", ":", 2)(0))
    End Function
    Public Function GetSectionLevels(ByRef strSectionCode As String) As String
        ' Returns the trimmed second colon field, for example "1-3" from "main:1-3" and "b" from
        ' "a:b:c". The appended "::" makes a name without any colon give "".
        GetSectionLevels = Trim(Split(strSectionCode & "::", ":", 3)(1))
    End Function
    ''' <summary>
    ''' Records why processing stopped on a segment. The first reason is stored as is. Later reasons
    ''' are appended after three spaces when blnApendixOnly is set, or after a localized separator
    ''' otherwise. blnFatalError also sets stop-reason-fatal.
    ''' </summary>
    Sub SetStopReason(ByRef objSegmElm As MSXML2.IXMLDOMElement _
                      , ByRef strReasonText As String _
                      , Optional ByRef blnApendixOnly As Boolean = False _
                      , Optional ByRef blnOnlyIfNoneExist As Boolean = False _
                      , Optional ByRef blnFatalError As Boolean = False _
                     )
        Dim strCurrReason    As String
        '
        strCurrReason = rpU.GetAttribute(objSegmElm, "stop-reason")
        If strCurrReason = "" Then
            objSegmElm.setAttribute("stop-reason", strReasonText)
        Else
            ' Leaving here skips the fatal flag too, so a reason refused because one already
            ' exists cannot set stop-reason-fatal.
            If blnOnlyIfNoneExist Then Exit Sub
            Call objSegmElm.setAttribute("stop-reason", strCurrReason & IIf(blnApendixOnly, "   ", rpLang("CReplicXdsUtilities", 1, 1, 1)) & strReasonText)
        End If
        If blnFatalError Then objSegmElm.setAttribute("stop-reason-fatal", "true")
    End Sub

    '====================================  XDS Changing  ====================================
    Public Function MoveUpdatedDocsToXds(ByRef objFromXdsDom As MSXML2.DOMDocument60 _
                                         , ByRef objToXdsDom As MSXML2.DOMDocument60 _
                                         , Optional ByVal blnUnremovableHistoryFile As Boolean = False _
                                        ) As Boolean
        ' Copies each document definition listed in ConfigVer.ChangedDocTypes from objFromXdsDom
        ' into objToXdsDom. An existing target is replaced at the same position. A missing target
        ' is appended to the group with the same label, or else to the last group. A name missing
        ' from the source sets mstrError and returns False, keeping the changes already made.
        Dim objChangedDocDef As MSXML2.IXMLDOMElement
        Dim objTopNewDocDef  As MSXML2.IXMLDOMElement
        Dim objOldDocDef     As MSXML2.IXMLDOMElement
        Dim objNewDocDef     As MSXML2.IXMLDOMElement
        Dim objHistDef       As MSXML2.IXMLDOMElement
        Dim lngDocIdx        As Long
        Dim arrToUpdateDocs() As String
        Dim objHistList      As MSXML2.IXMLDOMNodeList

        MoveUpdatedDocsToXds = False
        If objFromXdsDom Is Nothing Or objToXdsDom Is Nothing Then Exit Function
        If objFromXdsDom.documentElement Is Nothing Or objToXdsDom.documentElement Is Nothing Then GoTo labExit
        ' Stale updating marks are cleared, so that only the definitions copied in this run are
        ' protected from the removal step below.
        objHistList = objToXdsDom.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef[@updating]")
        For Each objHistDef In objHistList
            objHistDef.removeAttribute("updating")
        Next
        If Not objFromXdsDom.documentElement.getAttributeNode("the-biggest-id") Is Nothing Then _
            objToXdsDom.documentElement.setAttribute("the-biggest-id", objFromXdsDom.documentElement.getAttribute("the-biggest-id"))
        '
        arrToUpdateDocs = rpSettings.ConfigVer.ChangedDocTypes
        For lngDocIdx = 0 To UBound(arrToUpdateDocs)
            objOldDocDef = objFromXdsDom.selectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & arrToUpdateDocs(lngDocIdx) & "']")
            objNewDocDef = objToXdsDom.selectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & arrToUpdateDocs(lngDocIdx) & "']")
            If Not objOldDocDef Is Nothing Then
                ' The mark is set on the source node before cloning, so the copy carries it into
                ' the target. The source DOM is left with the attribute as well.
                objOldDocDef.setAttribute("updating", "")
                If objNewDocDef Is Nothing Then
                    objTopNewDocDef = objToXdsDom.selectSingleNode("/XDS/Final_Definitions/Definition_Group[@label='" & rpU.GetAttribute(objOldDocDef.parentNode, "label") & "']")
                    If objTopNewDocDef Is Nothing Then
                        objTopNewDocDef = objToXdsDom.selectSingleNode("/XDS/Final_Definitions/Definition_Group[position()=last()]")
                    End If
                    If Not objTopNewDocDef Is Nothing _
                        Then objNewDocDef = objTopNewDocDef.appendChild(objOldDocDef.cloneNode(True))
                Else
                    ' insertBefore followed by removeChild keeps the replacement at the old
                    ' definition's position in its group.
                    objChangedDocDef = objNewDocDef.parentNode.insertBefore(objOldDocDef.cloneNode(True), objNewDocDef)
                    objNewDocDef.parentNode.removeChild(objNewDocDef)
                    objNewDocDef = objChangedDocDef
                End If
            Else
                mstrError = rpLang("CReplicXdsUtilities", 1, 2, 1) & arrToUpdateDocs(lngDocIdx) & rpLang("CReplicXdsUtilities", 1, 2, 2)    '   update error
                Exit Function
            End If
        Next
        ' Unless the history file is unremovable, target definitions that were not just copied and
        ' no longer exist in the source are deleted.
        If Not blnUnremovableHistoryFile Then
            objHistList = objToXdsDom.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef[not(@updating) and name]")
            For Each objHistDef In objHistList
                If objFromXdsDom.selectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & objHistDef.selectSingleNode("name").text & "']") Is Nothing _
                Then objHistDef.parentNode.removeChild(objHistDef)
            Next
        End If
        MoveUpdatedDocsToXds = True

labExit:
    End Function
    ''' <summary>
    ''' Makes the target's Group_Definitions match the source. When the source has one with DocGroup
    ''' children, a copy replaces the target's or is inserted as the first child. When the source
    ''' has none, the target ends up with an element newly created by rpU.InsertElm in place of any
    ''' old one. A source Group_Definitions without DocGroup counts as none.
    ''' </summary>
    Public Function CloneDocGroupsDefNode(ByRef objFromXdsDom As MSXML2.DOMDocument60 _
                                          , ByRef objToXdsDom As MSXML2.DOMDocument60 _
                                         ) As Boolean
        Dim objChangedDocsGroupElm As MSXML2.IXMLDOMElement
        Dim objDocGroupsGroupElm As MSXML2.IXMLDOMElement
        '
        CloneDocGroupsDefNode = False
        If objFromXdsDom Is Nothing Or objToXdsDom Is Nothing Then Exit Function
        If objFromXdsDom.documentElement Is Nothing Or objToXdsDom.documentElement Is Nothing Then GoTo labExit
        objChangedDocsGroupElm = objFromXdsDom.selectSingleNode("/XDS/Group_Definitions[DocGroup]")
        objDocGroupsGroupElm = objToXdsDom.selectSingleNode("/XDS/Group_Definitions")
        If objDocGroupsGroupElm Is Nothing And objChangedDocsGroupElm Is Nothing Then
            Call rpU.InsertElm(objToXdsDom.documentElement, "Group_Definitions", True)
        ElseIf Not objDocGroupsGroupElm Is Nothing And Not objChangedDocsGroupElm Is Nothing Then
            objToXdsDom.documentElement.insertBefore(objChangedDocsGroupElm.cloneNode(True), objDocGroupsGroupElm)
            objToXdsDom.documentElement.removeChild(objDocGroupsGroupElm)
        ElseIf objDocGroupsGroupElm Is Nothing Then
            objToXdsDom.documentElement.insertBefore(objChangedDocsGroupElm.cloneNode(True), objToXdsDom.documentElement.firstChild)
        ElseIf objChangedDocsGroupElm Is Nothing Then
            Call rpU.InsertElm(objToXdsDom.documentElement, "Group_Definitions", True)
            objToXdsDom.documentElement.removeChild(objDocGroupsGroupElm)
        End If

        CloneDocGroupsDefNode = True

labExit:
    End Function
    ''' <summary>
    ''' Interface counterpart of MoveUpdatedDocsToXds, driven by ConfigVer.ChangedIntfTypes. Unlike
    ''' the document version, target interfaces that no longer exist in the source are always
    ''' removed, because there is no flag to keep them.
    ''' </summary>
    Public Function MoveUpdatedIntfssToXds(ByRef objFromXdsDom As MSXML2.DOMDocument60 _
                                           , ByRef objToXdsDom As MSXML2.DOMDocument60 _
                                          ) As Boolean
        Dim objHistList      As MSXML2.IXMLDOMNodeList
        Dim objChangedIfsElm As MSXML2.IXMLDOMElement
        Dim objOldIfsElm     As MSXML2.IXMLDOMElement
        Dim objNewIfsElm     As MSXML2.IXMLDOMElement
        Dim objHistIfsElm    As MSXML2.IXMLDOMElement
        Dim arrToUpdateIfs() As String
        Dim lngIfsIdx        As Long
        '
        MoveUpdatedIntfssToXds = False
        If objFromXdsDom Is Nothing Or objToXdsDom Is Nothing Then Exit Function
        If objFromXdsDom.documentElement Is Nothing Or objToXdsDom.documentElement Is Nothing Then GoTo labExit
        objHistList = objToXdsDom.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[@updating]")
        For Each objHistIfsElm In objHistList
            objHistIfsElm.removeAttribute("updating")
        Next
        arrToUpdateIfs = rpSettings.ConfigVer.ChangedIntfTypes
        For lngIfsIdx = 0 To UBound(arrToUpdateIfs)
            objOldIfsElm = objFromXdsDom.selectSingleNode("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name='" & arrToUpdateIfs(lngIfsIdx) & "']")
            objNewIfsElm = objToXdsDom.selectSingleNode("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name='" & arrToUpdateIfs(lngIfsIdx) & "']")
            If Not objOldIfsElm Is Nothing Then
                objOldIfsElm.setAttribute("updating", "")
                If objNewIfsElm Is Nothing Then
                    objChangedIfsElm = objToXdsDom.selectSingleNode("/XDS/Interface_Definitions/Interface_Defs_Group[@label='" & rpU.GetAttribute(objOldIfsElm.parentNode, "label") & "']")
                    If objChangedIfsElm Is Nothing _
                        Then objChangedIfsElm = objToXdsDom.selectSingleNode("/XDS/Interface_Definitions/Interface_Defs_Group[position()=last()]")
                    If Not objChangedIfsElm Is Nothing _
                        Then objNewIfsElm = objChangedIfsElm.appendChild(objOldIfsElm.cloneNode(True))
                Else
                    objHistIfsElm = objNewIfsElm.parentNode.insertBefore(objOldIfsElm.cloneNode(True), objNewIfsElm)
                    objNewIfsElm.parentNode.removeChild(objNewIfsElm)
                    objNewIfsElm = objHistIfsElm
                End If
            Else
                mstrError = rpLang("CReplicXdsUtilities", 1, 2, 1) & arrToUpdateIfs(lngIfsIdx) & rpLang("CReplicXdsUtilities", 1, 2, 2)     '   update error
                Exit Function
            End If
        Next
        objHistList = objToXdsDom.selectNodes("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[not(@updating) and name]")
        For Each objHistIfsElm In objHistList
            If objFromXdsDom.selectSingleNode("/XDS/Interface_Definitions/Interface_Defs_Group/InterfaceDef[name='" & objHistIfsElm.selectSingleNode("name").text & "']") Is Nothing _
            Then objHistIfsElm.parentNode.removeChild(objHistIfsElm)
        Next
        MoveUpdatedIntfssToXds = True

labExit:
    End Function
    ''' <summary>
    ''' Loads the cloned history, cleaned by GetClonedHistoryWashedDef, and marks each named
    ''' definition. Names starting with "x_" get used and unusable. Others get used when
    ''' objMergeXdsElm's document has them, and unusable when the cloned-merge file lacks them. It
    ''' returns the history root, or Nothing when objMergeXdsElm is not an XDS element or a file
    ''' fails to load.
    ''' </summary>
    Public Function GetClonedHistoryMarkedDef(ByRef objMergeXdsElm As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        Dim objHistXdsElm    As MSXML2.IXMLDOMElement
        Dim objDefElm        As MSXML2.IXMLDOMElement
        Dim objHistDefsList  As MSXML2.IXMLDOMNodeList
        Dim objMergeDefElm   As MSXML2.IXMLDOMElement
        Dim objMergeXdsDoc   As New CdatXDS
        '
        GetClonedHistoryMarkedDef = Nothing
        If objMergeXdsElm Is Nothing Then Exit Function
        If objMergeXdsElm.nodeName <> "XDS" Then GoTo labExit
        If Not objMergeXdsDoc.Load("cloned-merge") Then
            mstrError = objMergeXdsDoc.RpError.Description
            Exit Function
        End If
        objHistXdsElm = GetClonedHistoryWashedDef()
        If objHistXdsElm Is Nothing Then GoTo labExit
        ' Marks left from an earlier call are removed first, so each definition's state reflects
        ' only this comparison.
        objHistDefsList = objHistXdsElm.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef[@used or @unusable]")
        For Each objDefElm In objHistDefsList
            If Not objDefElm.getAttributeNode("unusable") Is Nothing Then _
                Call objDefElm.removeAttribute("unusable")
            If Not objDefElm.getAttributeNode("used") Is Nothing Then _
                Call objDefElm.removeAttribute("used")
        Next
        objHistDefsList = objHistXdsElm.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef[name[.!='']]")
        For Each objDefElm In objHistDefsList

            If rpU.StartsWith(objDefElm.selectSingleNode("name").text, "x_") Then
                objDefElm.setAttribute("unusable", "true")
                objDefElm.setAttribute("used", "true")
            Else
                ' The query is absolute, so it searches the whole document that objMergeXdsElm
                ' belongs to, not just that element's subtree.
                objMergeDefElm = objMergeXdsElm.selectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & objDefElm.selectSingleNode("name").text & "']")
                If Not objMergeDefElm Is Nothing Then
                    objDefElm.setAttribute("used", "true")
                End If
                objMergeDefElm = objMergeXdsDoc.SelectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & objDefElm.selectSingleNode("name").text & "']")
                If objMergeDefElm Is Nothing Then
                    objDefElm.setAttribute("unusable", "true")
                End If
            End If
        Next
        GetClonedHistoryMarkedDef = objHistXdsElm
labExit:
    End Function
    ''' <summary>
    ''' Prepares the cloned history for comparison. The "cloned" XDS is loaded unless objLoadedDom
    ''' is supplied; because that parameter is ByRef, the loaded DOM is returned to the caller.
    ''' Version attributes are stripped unless blnSkipVersionAttsRemoving is set. Every area under
    ''' content, and every element inside such an area, is marked clone="not-used".
    ''' </summary>
    Public Function GetClonedHistoryWashedDef(Optional ByRef objLoadedDom As MSXML2.DOMDocument60 = Nothing _
                                              , Optional ByVal blnSkipVersionAttsRemoving As Boolean = False) As MSXML2.IXMLDOMElement
        'XDS for the purpose of Clon
        Dim objXdsDoc        As CdatXDS
        Dim objNextHistList  As MSXML2.IXMLDOMNodeList
        Dim objAtomHistAttr  As MSXML2.IXMLDOMElement
        Dim objNextHistDef   As MSXML2.IXMLDOMElement
        '
        GetClonedHistoryWashedDef = Nothing
        If objLoadedDom Is Nothing Then
            objXdsDoc = New CdatXDS
            If Not objXdsDoc.Load("cloned") Then
                mstrError = objXdsDoc.RpError.Description
                Exit Function
            Else
                objLoadedDom = objXdsDoc.DOM
            End If
        End If
        '
        If Not blnSkipVersionAttsRemoving Then

            objNextHistList = objLoadedDom.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef//*[@from-version]")
            For Each objAtomHistAttr In objNextHistList
                objAtomHistAttr.removeAttribute("from-version")
            Next
            objNextHistList = objLoadedDom.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef//*[@to-version]")
            For Each objAtomHistAttr In objNextHistList
                objAtomHistAttr.removeAttribute("to-version")
            Next
            objNextHistList = objLoadedDom.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef//*[@updated-at]")
            For Each objAtomHistAttr In objNextHistList
                objAtomHistAttr.removeAttribute("updated-at")
            Next
        End If

        objNextHistList = objLoadedDom.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef/content//area")
        For Each objNextHistDef In objNextHistList
            objNextHistDef.setAttribute("clone", "not-used")
        Next
        ' Elements placed directly under content are not matched by this path and keep their clone
        ' state.
        objNextHistList = objLoadedDom.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef/content/area//element")
        For Each objNextHistDef In objNextHistList
            objNextHistDef.setAttribute("clone", "not-used")
        Next
        GetClonedHistoryWashedDef = objLoadedDom.documentElement
    End Function
    Public Function SelectClonedMergeDocsByHistory(ByRef objMergeXdsElem As MSXML2.IXMLDOMElement) As Boolean
        Dim blnInsteadOfHistory As Boolean
        Dim objHistXdsElm    As MSXML2.IXMLDOMElement
        Dim objHistDadElm    As MSXML2.IXMLDOMElement
        Dim objMergeXdsDoc   As New CdatXDS
        Dim objMergeDadDdoc  As New CdatDAD
        Dim objNewClonsDadDoc As CdatDAD
        Dim objNewClonsXdsDoc As CdatXDS
        Dim objNewClonsXdsMergeDoc As CdatXDS
        Dim objNewClonsXdsElm As MSXML2.IXMLDOMElement
        Dim objNewClonsXdsMergeElm As MSXML2.IXMLDOMElement
        Dim objMergeXdsForStIdxElm As MSXML2.IXMLDOMElement
        Dim objMergeDadForStIdxElm As MSXML2.IXMLDOMElement
        Dim objCurrStIdxElm  As MSXML2.IXMLDOMElement
        Dim strCurrStIdxElmName As String
        Dim lngCurrStIdxElm  As Long
        '
        blnInsteadOfHistory = (rpSettings.AppSettings.VersionsCount <= 1)
        objHistXdsElm = Nothing
        objHistDadElm = Nothing

        SelectClonedMergeDocsByHistory = False
        If objMergeXdsElem Is Nothing Then Exit Function
        If Not rpSettings.AppSettings.VersionsCloned Then GoTo labExit

        ' The add and remove lists are read right after the modal dialog closes. A dialog closed
        ' without OK returns False and leaves everything unchanged.
        frmChooseDefs.MergeXDSElem = objMergeXdsElem
        frmChooseDefs.ShowDialog()
        If Not frmChooseDefs.OkStatus Then GoTo labExit
        If UBound(mstrToRemoveArr) < 0 And UBound(mstrToAddArr) < 0 Then
            SelectClonedMergeDocsByHistory = True
            Exit Function
        End If
        ' Removals are refused while history versions are kept. mstrError explains why and False
        ' is returned before anything is loaded.
        If UBound(mstrToRemoveArr) >= 0 And Not blnInsteadOfHistory Then
            mstrError = rpLang("CReplicXdsUtilities", 1, 3, 1)
            GoTo labExit
        End If

        If Not blnInsteadOfHistory Then
            If Not objMergeDadDdoc.Load("history") Then
                mstrError = objMergeDadDdoc.RpError.Description
                GoTo labExit
            End If
            If Not objMergeXdsDoc.Load("history") Then
                mstrError = objMergeXdsDoc.RpError.Description
                GoTo labExit
            End If
        End If
        If UBound(mstrToAddArr) >= 0 Then
            objNewClonsDadDoc = New CdatDAD
            If Not objNewClonsDadDoc.Load("cloned") Then
                mstrError = objNewClonsDadDoc.RpError.Description
                GoTo labExit
            End If
            objNewClonsXdsDoc = New CdatXDS
            If Not objNewClonsXdsDoc.Load("cloned") Then
                mstrError = objNewClonsXdsDoc.RpError.Description
                GoTo labExit
            End If
            objNewClonsXdsMergeDoc = New CdatXDS
            If Not objNewClonsXdsMergeDoc.Load("cloned-merge") Then
                mstrError = objNewClonsXdsMergeDoc.RpError.Description
                GoTo labExit
            End If
            ' Added definitions go into a Definition_Group labelled clon-adds, which is created
            ' under the merge XDS's Final_Definitions when it does not yet exist.
            objNewClonsXdsMergeElm = objMergeXdsElem.selectSingleNode("Final_Definitions")
            If objNewClonsXdsMergeElm Is Nothing Then GoTo labExit
            If objNewClonsXdsMergeElm.selectSingleNode("Definition_Group[@label='clon-adds']") Is Nothing _
            Then
                objNewClonsXdsMergeElm = rpU.InsertElm(objNewClonsXdsMergeElm, "Definition_Group")
                objNewClonsXdsMergeElm.setAttribute("label", "clon-adds")
            Else
                objNewClonsXdsMergeElm = objNewClonsXdsMergeElm.selectSingleNode("Definition_Group[@label='clon-adds']")
            End If

            If Not blnInsteadOfHistory Then
                objHistXdsElm = objMergeXdsDoc.SelectSingleNode("/XDS/Final_Definitions")
                If objHistXdsElm Is Nothing Then GoTo labExit
                If objHistXdsElm.selectSingleNode("Definition_Group[@label='clon-adds']") Is Nothing _
                Then
                    objHistXdsElm = rpU.InsertElm(objHistXdsElm, "Definition_Group")
                    objHistXdsElm.setAttribute("label", "clon-adds")
                Else
                    objHistXdsElm = objHistXdsElm.selectSingleNode("Definition_Group[@label='clon-adds']")
                End If
                objHistDadElm = objMergeDadDdoc.SelectSingleNode("/DAD/Definition_Group[@name='clon-adds']")
                If objHistDadElm Is Nothing Then
                    objHistDadElm = rpU.InsertElm(objMergeDadDdoc.DocumentElement, "Definition_Group")
                    objHistDadElm.setAttribute("name", "clon-adds")
                End If
            End If
            For lngCurrStIdxElm = 0 To UBound(mstrToAddArr)
                strCurrStIdxElmName = mstrToAddArr(lngCurrStIdxElm)
                objNewClonsXdsElm = objMergeXdsElem.selectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & strCurrStIdxElmName & "']")
                ' A definition already in the merge XDS is not copied again. Otherwise it is
                ' copied from the cloned-merge file, if that file has it.
                If objNewClonsXdsElm Is Nothing Then
                    objNewClonsXdsElm = objNewClonsXdsMergeDoc.SelectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & strCurrStIdxElmName & "']")
                    If Not objNewClonsXdsElm Is Nothing Then
                        Call objNewClonsXdsMergeElm.appendChild(objNewClonsXdsElm.cloneNode(True))
                    End If
                End If
                ' In history mode, the history XDS and DAD receive the cloned definitions they
                ' lack, under their own clon-adds groups.
                If Not blnInsteadOfHistory Then
                    objMergeXdsForStIdxElm = objMergeXdsDoc.SelectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & strCurrStIdxElmName & "']")
                    If objMergeXdsForStIdxElm Is Nothing Then
                        objMergeXdsForStIdxElm = objNewClonsXdsDoc.SelectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & strCurrStIdxElmName & "']")
                        If Not objMergeXdsForStIdxElm Is Nothing Then
                            Call objHistXdsElm.appendChild(objMergeXdsForStIdxElm.cloneNode(True))
                        End If
                    End If
                    objMergeDadForStIdxElm = objMergeDadDdoc.SelectSingleNode(rDdU.DadDocRef & "[@name='" & strCurrStIdxElmName & "']")
                    If objMergeDadForStIdxElm Is Nothing Then
                        objMergeDadForStIdxElm = objNewClonsDadDoc.SelectSingleNode(rDdU.DadDocRef & "[@name='" & strCurrStIdxElmName & "']")
                        If Not objMergeDadForStIdxElm Is Nothing Then
                            Call objHistDadElm.appendChild(objMergeDadForStIdxElm.cloneNode(True))
                        End If
                    End If
                End If
            Next
        End If
        ' Removals apply only to the merge XDS in memory. Names that are not found are ignored.
        If Not UBound(mstrToRemoveArr) < 0 Then
            For lngCurrStIdxElm = 0 To UBound(mstrToRemoveArr)
                strCurrStIdxElmName = mstrToRemoveArr(lngCurrStIdxElm)
                objCurrStIdxElm = objMergeXdsElem.selectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & strCurrStIdxElmName & "']")
                If Not objCurrStIdxElm Is Nothing Then
                    Call objCurrStIdxElm.parentNode.removeChild(objCurrStIdxElm)
                End If
            Next
        End If
        ' Both history files are saved only after all additions succeeded. A failing save stops
        ' before the second file is written.
        If Not blnInsteadOfHistory Then
            If Not objMergeXdsDoc.Save("") Then
                mstrError = objMergeXdsDoc.RpError.Description
                GoTo labExit
            End If
            If Not objMergeDadDdoc.Save("") Then
                mstrError = objMergeDadDdoc.RpError.Description
                GoTo labExit
            End If
        End If
        SelectClonedMergeDocsByHistory = True
labExit:
    End Function
    ''' <summary>
    ''' Trims the history XDS and DAD to what the merge still contains. Every named, non-"x_"
    ''' history definition that is absent from objMergeXdsElm's document is marked off, together
    ''' with the DAD document of the same name, and all marked nodes are then removed. Each of the
    ''' three roots must be an element of the expected kind, or the method returns False.
    ''' </summary>
    Public Function EstablishClonedHistoryByMerge(ByRef objMergeXdsElm As MSXML2.IXMLDOMElement _
                                                  , ByRef objHistXdsElm As MSXML2.IXMLDOMElement _
                                                  , ByRef objHistDadElm As MSXML2.IXMLDOMElement _
                                                 ) As Boolean

        Dim objMergeEstablList As MSXML2.IXMLDOMNodeList
        Dim objMergeEstablElm As MSXML2.IXMLDOMElement
        Dim strMergeEstablStName As String
        Dim objSearchedMergeEstablDadElm As MSXML2.IXMLDOMElement
        Dim objHistsMergeEstablElm As MSXML2.IXMLDOMElement
        '
        EstablishClonedHistoryByMerge = False
        If objMergeXdsElm Is Nothing Then Exit Function
        If objMergeXdsElm.nodeName <> "XDS" Then GoTo labExit
        If objHistXdsElm Is Nothing Then GoTo labExit
        If objHistXdsElm.nodeName <> "XDS" Then GoTo labExit
        If objHistDadElm Is Nothing Then GoTo labExit
        If objHistDadElm.nodeName <> "DAD" Then GoTo labExit

        ' Old off marks are cleared first, so the removal below deletes only what this comparison
        ' marked.
        objMergeEstablList = objHistXdsElm.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef[@off]")
        For Each objMergeEstablElm In objMergeEstablList
            objMergeEstablElm.removeAttribute("off")
        Next
        objMergeEstablList = objHistDadElm.selectNodes(rDdU.DadDocRef & "[@off]")
        For Each objMergeEstablElm In objMergeEstablList
            objMergeEstablElm.removeAttribute("off")
        Next

        objMergeEstablList = objHistXdsElm.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef[name[.!='']]")
        For Each objMergeEstablElm In objMergeEstablList

            strMergeEstablStName = objMergeEstablElm.selectSingleNode("name").text
            objSearchedMergeEstablDadElm = objHistDadElm.selectSingleNode(rDdU.DadDocRef & "[@name='" & strMergeEstablStName & "']")

            If Not rpU.StartsWith(strMergeEstablStName, "x_") Then
                objHistsMergeEstablElm = objMergeXdsElm.selectSingleNode("/XDS/Final_Definitions/Definition_Group/DocumentDef[name='" & strMergeEstablStName & "']")
                If objHistsMergeEstablElm Is Nothing Then
                    objMergeEstablElm.setAttribute("off", "true")
                    If Not objSearchedMergeEstablDadElm Is Nothing Then
                        objSearchedMergeEstablDadElm.setAttribute("off", "true")
                    End If
                End If
            End If
        Next

        ' Marking first and removing afterwards keeps the name comparison free of deletions. A DAD
        ' document is removed only when an XDS definition of the same name was marked.
        objMergeEstablList = objHistXdsElm.selectNodes("/XDS/Final_Definitions/Definition_Group/DocumentDef[@off]")
        For Each objMergeEstablElm In objMergeEstablList
            objMergeEstablElm.parentNode.removeChild(objMergeEstablElm)
        Next
        objMergeEstablList = objHistDadElm.selectNodes(rDdU.DadDocRef & "[@off]")
        For Each objMergeEstablElm In objMergeEstablList
            objMergeEstablElm.parentNode.removeChild(objMergeEstablElm)
        Next

        EstablishClonedHistoryByMerge = True

labExit:
    End Function

    Public ReadOnly Property XdsFinalDocRef() As String
        Get
            Return XDS_FINAL_DEFS_REF
        End Get
    End Property
    Public ReadOnly Property sError() As String
        Get
            Return mstrError
        End Get
    End Property

    ''' <summary>
    ''' Discards the current list and creates lngLength empty slots. A length of 0 or less gives an
    ''' empty array whose UBound is -1. Any error from ReDim is swallowed and the list stays
    ''' unchanged.
    ''' </summary>
    Friend Sub SetToRemoveListSize(ByVal lngLength As Long)
        Try
            If lngLength < 0 Then lngLength = 0
            ReDim mstrToRemoveArr(lngLength - 1)
        Catch ex As Exception
        End Try
    End Sub
    Friend Sub SetToAddListSize(ByVal lngLength As Long)
        Try
            If lngLength < 0 Then lngLength = 0
            ReDim mstrToAddArr(lngLength - 1)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Indexes outside the current size, including any set before SetToRemoveListSize, are silently
    ''' ignored because the exception is swallowed.
    ''' </summary>
    Friend Sub SetToRemoveItem(ByVal idx As Long, ByRef strValue As String)
        Try
            mstrToRemoveArr(idx) = strValue
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same rule as SetToRemoveItem for the add list: the list must be sized with SetToAddListSize
    ''' first, or the value is dropped.
    ''' </summary>
    Friend Sub SetToAddItem(ByVal idx As Long, ByRef strValue As String)
        Try
            mstrToAddArr(idx) = strValue
        Catch ex As Exception
        End Try
    End Sub
End Class
