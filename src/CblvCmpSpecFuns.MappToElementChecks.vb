Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Class CblvCmpSpecFuns

#Region "Check Output-Method, Mode, Section, Release Level, Release Section and Secrecy-Lev for Segment elements."

    ' This function checks some ccAtts attributes on 'segment' elements.
    Public Function CheckMappToElements(ByRef objSegmentElem As IXMLDOMElement) As Boolean
        '
        Dim objProjDef As IXMLDOMElement
        Dim objMappToElemList As IXMLDOMNodeList
        Dim objMappToElem As IXMLDOMElement
        Dim i As Short
        Dim objMappToAppElem As IXMLDOMElement
        Dim strMappToAppRef As String
        Dim strMappToAppAttrList As String
        Dim objSegmentAttributeList As IXMLDOMNodeList
        Dim strInputOnAttrList As String
        Dim strOutputOnAttrList As String
        Dim strAppSplit As String
        Dim strDocSplit As String
        Dim strInitSecrecyLev As String
        Dim strTagValue As String
        Dim strSegmentAttrValue As String
        Dim strSecrecyLevAttrList As String
        Dim strMappToAppSecrecy As String
        Dim lStoreNodeLongNameHandle As Integer
        Dim strReleaseLevelAttribute As String
        Dim strSectionAttribute As String
        Dim strReleaseSectionAttribute As String
        Dim strReleaseLevel As String
        Dim strReleaseSecrecy As String
        Dim strOutputMethodAttrList As String
        Dim strInputMethodAttrList As String
        Dim strModeAttributeList As String
        Dim strModeAttributeValue As String
        Dim blnOutput As Boolean
        Dim strOutputParamsAttrList As String
        Dim strInputParamsAttrList As String
        Dim strSectionSecrecyValue As String
        Dim strInitDocSection As String
        Dim strMappToAppSection As String
        Dim strMappSection As String
        Dim strReleaseSection As String
        Dim strMappReleaseLev As String
        Dim strInitDocSecrecy As String
        Dim strMappToAppOutputOn As String
        Dim strMappOutputOn As String
        Dim strMappToAppInputOn As String
        Dim strMappInputOn As String
        Dim strMappInputMethod As String
        Dim strMappToAppInputMethod As String
        Dim strMappInputParams As String
        Dim strMappToAppInputParams As String
        Dim strMappToAppOutputMethod As String
        Dim strMappToAppOutputParams As String
        Dim strMappOutputMethod As String
        Dim strMappOutputParams As String
        Dim strMappToAppMode As String
        Dim strMappMode As String
        Dim strMappReleaseSec As String
        Dim strStoreNodeLongName As String
        Dim strMappToAppSecrecyLev As String
        '
        If objSegmentElem Is Nothing Then Exit Function

        '-- We read the project definition

        objProjDef = rXdU.GetOwnerDefNode(objSegmentElem, False)

        If objProjDef Is Nothing Then
            Exit Function
        End If

        '-- This is used when we are going to write error messages on the
        '-- RpWarn collection.
        mobjError.Reference = rXdU.GetSegmentWayInXDS(objSegmentElem)

        ' A failed split leaves mobjError filled in and makes this function return False with
        ' nothing else changed after that point.
        objMappToElemList = objSegmentElem.selectNodes("mapp-to")

        '-- This part of the function searches for all the mapp-to/@ref attributes
        '-- which contain NSPREF, or PURSPS aliases and converts them to relative
        '-- references (Either achieving the split or rejecting the @ref attribute).

        '-- First, we apply the instructions NON-split & NON-keep.
        For i = 0 To objMappToElemList.length - 1

            objMappToElem = objMappToElemList(i)

            ' The copies produced by a split carry a ":purpose:path" ref, which this function
            ' answers with "none" on the next visit, so each element is split at most once.
            strAppSplit = SplitMappToByInstruction(objMappToElem, objProjDef)

            '-- Don't drop the element, because we should use its app-to
            '-- children.
            Select Case strAppSplit
                Case "split"
                    objMappToElemList = objSegmentElem.selectNodes("mapp-to")
                    ' A split removes the current element and inserts copies, so the list is read
                    ' again and i is stepped back; Next then revisits the same index, which now
                    ' holds a different element.
                    i = i - 1
                Case "none"
                Case "error"
                    Exit Function
            End Select

        Next

        '-- Then, we apply the instruction "split by relative reference" (by
        '-- appSet/docSet/doc aliases).
        For i = 0 To objMappToElemList.length - 1

            objMappToElem = objMappToElemList(i)

            ' This step only accepts the ":purpose:path" form, so it relies on the loop above
            ' having converted every application or document reference first.
            strDocSplit = SplitMappToByRelRef(objMappToElem, objProjDef)

            '-- Don't drop the element, because we should use its app-to
            '-- children.
            Select Case strDocSplit
                Case "split"
                    objMappToElemList = objSegmentElem.selectNodes("mapp-to")
                    i = i - 1
                Case "none"
                Case "error"
                    Exit Function
            End Select

        Next


        '-- The following functions merges the attributes of the mapp-to
        '-- element with the attributes of the related app-to. In case of
        '-- conflict, the function uses the app-to attribute value in
        '-- order to update the mapp-to element attribute value.

        '-- For each mapp-to we must look for all the attributes inherited
        '--  from its doc elements, cause now some of them can be overridden
        '-- by a mapp-to attribute

        On Error GoTo ErrHandler
        For Each objMappToElem In objMappToElemList

            objMappToAppElem = rXdU.GetMappToAppElem(objMappToElem, "", "", "", objProjDef)

            '-- We process the secrecy-lev attribute.

            ' This is the secrecy-lev of the segment node.
            strInitSecrecyLev = rpU.GetAttribute(objSegmentElem, "secrecy-lev")

            ' This is the secrecy-lev of the node mapp-to.
            strMappToAppSecrecy = rpU.GetAttribute(objMappToElem, "secrecy-lev")

            ' This is the attribute secrecy-lev of the mapp-to.
            strSecrecyLevAttrList = "secrecy-lev"

            ' This function assigns a value to the attribute secrecy-lev
            ' of the node mapp-to.
            strMappToAppSecrecyLev = CreateStrSecrecyLev(strInitSecrecyLev, strMappToAppSecrecy, rpSettings.AppSettings.InitDocumentSecrecyLev, "", "", "")

            ' The secrecy-lev is written back before the section is computed, because the section
            ' step reads the already resolved secrecy-lev of this mapp-to.
            rpU.SetFullAttribute(objMappToElem, strSecrecyLevAttrList, strMappToAppSecrecyLev, False, False, 0)

            '-- We process the section attribute.

            ' Read the initial section attribute from the segment.
            strInitDocSection = rpU.GetAttribute(objSegmentElem, "section")
            ' Read the secrecy-lev attribute from the mapp-to.
            strSectionSecrecyValue = rpU.GetAttribute(objMappToElem, "secrecy-lev")

            'We read the section attribute from a mapp-to.
            strMappToAppSection = rpU.GetAttribute(objMappToElem, "section")

            ' This function assigns some values to the section attribute of the node mapp-to.
            strMappSection = CreateStrSection(strInitDocSection, strMappToAppSection, rpSettings.AppSettings.InitDocumentSection, strSectionSecrecyValue, "", "", "", False, "", "", "", "")

            rpU.SetFullAttribute(objMappToElem, "section", strMappSection, False, False, 0)

            ' This check covers both CreateStrSecrecyLev and CreateStrSection above. The
            ' attributes are already written when a failure is detected here.
            If mobjError.Number <> 0 Then
                Exit Function
            End If


            strReleaseLevel = rpU.GetAttribute(objMappToElem, "release-level")
            strMappReleaseLev = CreateStrSecrecyLev("", strReleaseLevel, "", "", "", "")
            ' The release-level is written back first, so that the re-read below passes the
            ' resolved value to the release-section computation.
            rpU.SetFullAttribute(objMappToElem, "release-level", strMappReleaseLev, False, False, 0)

            ' Read the release section attribute from the mapp-to.
            strReleaseSection = rpU.GetAttribute(objMappToElem, "release-section")
            ' Read the release level attribute from the mapp-to.
            strReleaseLevelAttribute = rpU.GetAttribute(objMappToElem, "release-level")

            strMappReleaseSec = CreateStrSection("", strReleaseSection, "", strReleaseLevelAttribute, "", "", "", False, "", "", "", "")
            rpU.SetFullAttribute(objMappToElem, "release-section", strMappReleaseSec, False, False, 0)

            ' We exit from the function if the function CreateStrSection has a result error.
            If mobjError.Number <> 0 Then Exit Function

            strOutputOnAttrList = "output-on"
            strMappOutputOn = CreateStrOutputOn(objMappToElem)

            rpU.SetFullAttribute(objMappToElem, "output-on", strMappOutputOn, False, False, 0)

            If mobjError.Number <> 0 Then Exit Function

            strInputOnAttrList = "input-on"
            strMappInputOn = CreateStrInputOn(objMappToElem, objMappToAppElem)

            rpU.SetFullAttribute(objMappToElem, "input-on", strMappInputOn, False, False, 0)

            If mobjError.Number <> 0 Then Exit Function

            strOutputMethodAttrList = "output-method"

            strMappOutputMethod = CreateStrMappMethod(objMappToElem, objMappToAppElem, True)

            rpU.SetFullAttribute(objMappToElem, "output-method", strMappOutputMethod, False, False, 0)

            If mobjError.Number <> 0 Then Exit Function

            strInputMethodAttrList = "input-method"

            strMappInputMethod = CreateStrMappMethod(objMappToElem, objMappToAppElem, False)

            rpU.SetFullAttribute(objMappToElem, "input-method", strMappInputMethod, False, False, 0)

            If mobjError.Number <> 0 Then Exit Function

            strModeAttributeList = "mode"
            strModeAttributeValue = rpU.GetAttribute(objMappToElem, "mode")

            strMappMode = CreateStrMappMode(strModeAttributeValue, objMappToElem)
            rpU.SetFullAttribute(objMappToElem, "mode", strMappMode, False, False, 0)

            If mobjError.Number <> 0 Then Exit Function

            strOutputParamsAttrList = "output-params"

            strMappOutputParams = CreateStrMappParams(objMappToElem, objMappToAppElem, True)

            rpU.SetFullAttribute(objMappToElem, "output-params", strMappOutputParams, False, False, 0)

            If mobjError.Number <> 0 Then Exit Function

            strInputParamsAttrList = "input-params"

            strMappInputParams = CreateStrMappParams(objMappToElem, objMappToAppElem, False)

            rpU.SetFullAttribute(objMappToElem, "input-params", strMappInputParams, False, False, 0)

            If mobjError.Number <> 0 Then Exit Function

        Next

        ' True is returned only after every mapp-to is processed. On any earlier exit the result
        ' stays False and Reference still names the segment for the error report.
        CheckMappToElements = True
        mobjError.Reference = ""

        On Error GoTo 0
        Exit Function

' This handler catches unexpected runtime errors only. Failures reported by the helpers leave the
' function through the Number checks above.
ErrHandler:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 13, 3, 1, False, "", False) & Err.Description
            .Number = 236
            .ProcedureName = "CheckMappToElements"
        End With
        On Error GoTo 0

    End Function

    ' This function checks if the @ref attribute contains an application,
    ' or a purpose alias and if that is the case, splits the element <mapp-to>
    ' into a sequence of <mapp-to>, in production XDR, splitting by application
    ' or document name.
    Private Function SplitMappToByInstruction(ByRef objMappToElm As IXMLDOMElement,
                                             ByRef objOwnerDefElem As IXMLDOMElement) As String
        Dim objSplittedMappTo As IXMLDOMElement
        Dim objNodeList As IXMLDOMNodeList
        Dim objSplittedNodeList As IXMLDOMNodeList
        Dim objSplittedAppElem As IXMLDOMElement
        Dim strTemp() As String
        Dim sLast As String
        Dim sMiddle As String
        Dim strAttrRefValue As String, objMappToParentElm As IXMLDOMElement
        Dim objAttNodelist As IXMLDOMNodeList, i As Short
        Dim blnProcessWithOutput As Boolean

        strAttrRefValue = rpU.GetAttribute(objMappToElm, "ref")

        On Error GoTo ErrHandler

        If strAttrRefValue = "" Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 4, 1, False, "", False))
        End If

        objMappToParentElm = objMappToElm.parentNode

        '-- If we enter here, we can split an element.
        strTemp = Split(strAttrRefValue, ":", 3)

        ' The limit of 3 keeps any further colons inside the path, for example "app:doc:/a:b"
        ' gives "app", "doc" and "/a:b". A ref with fewer than two colons is rejected.
        If UBound(strTemp) < 2 Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 5, 1, False, "", False))
        End If

        sLast = Trim(strTemp(2))

        If sLast = "" Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 6, 1, False, "", False))
        End If

        '-- Select the "doc" elements from app or purpose

        If strTemp(0) <> "" And strTemp(1) = "" Then

            objNodeList = objOwnerDefElem.selectNodes("mapp-to-app[@application='" & strTemp(0) & "']")

        ElseIf strTemp(1) <> "" Then

            If strTemp(0) = "" Then

                objNodeList = objOwnerDefElem.selectNodes("mapp-to-app[@purpose='" & strTemp(1) & "']")
                sMiddle = strTemp(1)
                blnProcessWithOutput = True

            Else

                objNodeList = objOwnerDefElem.selectNodes("mapp-to-app[@application='" & strTemp(0) & "' and @document='" & strTemp(1) & "']")

            End If

        Else

            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 7, 1, False, "", False))

        End If

        ' This check also applies to the purpose form, so a purpose that no mapp-to-app declares
        ' is an error.
        If objNodeList.length = 0 Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 8, 1, False, "", False))
        End If

        '-- Here, we can split mapp-to
        If Not blnProcessWithOutput Then

            '-- For each app/doc pair, we create a new element mapp-to/@ref=":app:...",
            '-- copied from the original mapp-to element.
            For Each objSplittedAppElem In objNodeList

                objSplittedMappTo = rpU.InsertElm(objMappToParentElm, "mapp-to", False, Nothing, "", False)
                ' Each new ref uses the purpose of the matched mapp-to-app. For example,
                ' "app1::/seg" with two matches becomes ":P1:/seg" and ":P2:/seg".
                objSplittedMappTo.setAttribute("ref", ":" & rpU.GetAttribute(objSplittedAppElem, "purpose") & ":" & sLast)

                '-- Copy the rest of the original mapp-to attributes
                objAttNodelist = objMappToElm.selectNodes("@*[name()!='ref']")

                For i = 0 To objAttNodelist.length - 1

                    objSplittedMappTo.setAttribute(objAttNodelist.item(i).nodeName, _
                                                      objAttNodelist.item(i).nodeValue)

                Next

            Next

        End If

        '-- And finally, we remove the original mapp-to element.
        If Not blnProcessWithOutput Then

            ' The original is removed only after the loop, because its attributes are read for
            ' every copy.
            objMappToParentElm.removeChild(objMappToElm)

        End If

        If Not blnProcessWithOutput Then
            SplitMappToByInstruction = "split"
        Else
            SplitMappToByInstruction = "none"
        End If

        On Error GoTo 0
        Exit Function

ErrHandler:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 13, 9, 1, False, "", False) & strAttrRefValue & "' - " & Err.Description
            .Number = 250
            .ProcedureName = "SplitMappToByInstruction"
        End With
        On Error GoTo 0
        SplitMappToByInstruction = "error"
    End Function

    ' This function checks if the @ref attribute contains an application, a
    ' purpose, a segment reference and a reference to an element included into
    ' the segment. If that is the case, splits the element <mapp-to> into a
    ' sequence of <mapp-to>, in production XDR, splitting by application name and
    ' document and if the <mapp-to> is located at <area> level, drops the attributes
    ' and returns "None".
    Private Function SplitMappToByRelRef(ByRef objMappToElm As IXMLDOMElement,
                                                ByRef objOwnerDefElem As IXMLDOMElement) As String
        Dim objSplittedMappTo As IXMLDOMElement
        Dim objNodeList As IXMLDOMNodeList
        Dim objSplittedNodeList As IXMLDOMNodeList
        Dim objSplittedAppElem As IXMLDOMElement
        Dim strTemp() As String
        Dim strTempRef() As String
        Dim sLast As String
        Dim sMiddle As String
        Dim strAttrRefValue As String, objMappToParentElm As IXMLDOMElement
        Dim objAttNodelist As IXMLDOMNodeList, i As Short
        Dim blnRelativeRef As Boolean
        Dim blnExecuted As Boolean

        strAttrRefValue = rpU.GetAttribute(objMappToElm, "ref")

        On Error GoTo ErrHandler

        If strAttrRefValue = "" Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 10, 1, False, "", False))
        End If

        objMappToParentElm = objMappToElm.parentNode

        '-- If we enter here, we can split an element.
        strTemp = Split(strAttrRefValue, ":", 3)

        If UBound(strTemp) < 2 Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 11, 1, False, "", False))
        End If

        sLast = Trim(strTemp(2))

        If sLast = "" Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 12, 1, False, "", False))
        End If

        ' Only ":purpose:path" is valid here. An application or document part, or an empty
        ' purpose, is rejected.
        If strTemp(0) <> "" Or strTemp(1) = "" Then

            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 13, 1, False, "", False))

        Else

            sMiddle = strTemp(1)

        End If

        Select Case Left$(sLast, 1)
            Case "."
                ' A "." path is relative to the enclosing area, so the element holding this
                ' mapp-to must sit directly under an area.
                If Not objMappToParentElm.parentNode.nodeName = "area" Then

                    Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 14, 1, False, "", False))

                End If

                ' The candidates are the area's own mapp-to elements with the same purpose and an
                ' absolute path. Each one gives a base path for the relative one.
                objNodeList = objMappToParentElm.parentNode.selectNodes("mapp-to[starts-with(@ref, ':" & sMiddle & ":/')]")

                SplitMappToByRelRef = "split"

            Case "/"

                ' A "/" path is resolved in place on the same element. It is not split, and the
                ' caller's loop moves on.
                If Not GetExternalResRef(sMiddle, sLast, objOwnerDefElem, objMappToElm) Then

                    On Error GoTo ErrHandler
                    Err.Raise(1, "", mobjError.Description)

                End If

                ' In this case, we don't split.
                SplitMappToByRelRef = "none"

                Exit Function

            Case Else

                Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 13, 15, 1, False, "", False) & sLast & rpLang("CblvCmpSpecFuns", 13, 15, 2, False, "", False))

        End Select

        On Error GoTo ErrHandler

        ' objNodeList is only set by the "." branch. The other branches leave the function before
        ' this point.
        If objNodeList.length = 0 Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 14, 1, 1, False, "", False) & sLast & rpLang("CblvCmpSpecFuns", 14, 1, 2, False, "", False))
        End If

        '-- For each match, we create a new element mapp-to/@ref=":purp:/...",

        For Each objSplittedAppElem In objNodeList

            ' The starts-with match above guarantees two colons, so the third part is the area's
            ' absolute path. For example, ":p:/a/b" with ".x" gives "/a/b/.x".
            strTempRef = Split(objSplittedAppElem.getAttribute("ref"), ":", 3)

            ' The copy is inserted before it is resolved, because GetExternalResRef compares
            ' against the copy's parent and writes dad-info to it.
            objSplittedMappTo = rpU.InsertElm(objMappToParentElm, "mapp-to", False, Nothing, "", False)
            If GetExternalResRef(sMiddle, strTempRef(2) & "/" & sLast, objOwnerDefElem, objSplittedMappTo) Then

                blnExecuted = True

                '-- Copy the rest of the original mapp-to attributes
                objAttNodelist = objMappToElm.selectNodes("@*[name()!='ref']")

                ' These attributes are copied after resolution, so values on the original override
                ' nsp, node or union taken from the external segment.
                For i = 0 To objAttNodelist.length - 1

                    objSplittedMappTo.setAttribute(objAttNodelist.item(i).nodeName,
                                                      objAttNodelist.item(i).nodeValue)

                Next

            Else

                ' A copy whose path does not resolve is dropped, so no half-built mapp-to remains.
                objMappToParentElm.removeChild(objSplittedMappTo)

            End If

            On Error GoTo ErrHandler

        Next

        ' This fails only when no candidate resolved. mobjError.Description then holds the text of
        ' the last failure.
        If Not blnExecuted Then

            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 14, 2, 1, False, "", False) & mobjError.Description)

        End If

        ' The original is removed only when at least one copy took its place.
        objMappToParentElm.removeChild(objMappToElm)

        SplitMappToByRelRef = "split"

        On Error GoTo 0
        Exit Function

ErrHandler:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = rpLang("CblvCmpSpecFuns", 14, 3, 1, False, "", False) & strAttrRefValue & "' - " & Err.Description
            .Number = 251
            .ProcedureName = "SplitMappToByRelRef"
        End With
        On Error GoTo 0
        SplitMappToByRelRef = "error"
    End Function

    ' For a ref-pattern like "." or "/", checks if the external file segment exists.
    Private Function GetExternalResRef(ByRef strAlias As String, ByRef strAbsPath As String, ByRef objOwnerDef As IXMLDOMElement, ByRef objMappToElem As IXMLDOMElement) As Boolean
        Dim objExtSegment As IXMLDOMElement
        Dim objAppDocDef1 As IXMLDOMElement
        Dim objAppDocDef2 As IXMLDOMElement
        Dim strAppRef As String
        Dim strDocRef As String
        Dim sMiddle As String = ""
        Dim objMappToApp As IXMLDOMElement

        On Error GoTo ErrHandler

        ' Only the first mapp-to-app with this purpose is used to locate the external document.
        objMappToApp = objOwnerDef.selectSingleNode("mapp-to-app[@purpose='" & strAlias & "']")

        ' Or evaluates both sides. A missing purpose and an empty alias give the same error.
        If objMappToApp Is Nothing Or strAlias = "" Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 14, 4, 1, False, "", False) & strAlias & ".")
        End If

        If strAbsPath = "" Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 14, 5, 1, False, "", False))
        End If

        strAppRef = rpU.GetAttribute(objMappToApp, "application")
        strDocRef = rpU.GetAttribute(objMappToApp, "document")

        objAppDocDef1 = GetExternalAppDocDefNode(strAppRef, strDocRef, "", objOwnerDef, Nothing, False)

        objExtSegment = rXdU.SelectExternalSegment(strAbsPath, objAppDocDef1, objMappToApp, Nothing)

        '-- We don't process the segment because, if it doesn't exist, the
        '-- mapp-to/@ref will be removed.
        If objExtSegment Is Nothing Then
            Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 14, 6, 1, False, "", False) & strAbsPath & rpLang("CblvCmpSpecFuns", 14, 6, 2, False, "", False) & strDocRef & rpLang("CblvCmpSpecFuns", 14, 6, 3, False, "", False) & strAppRef & rpLang("CblvCmpSpecFuns", 14, 6, 4, False, "", False))
        Else

            ' The external segment must be the same kind of element as the one holding the
            ' mapp-to.
            If Not objExtSegment.nodeName = objMappToElem.parentNode.nodeName Then

                Err.Raise(1, "", rpLang("CblvCmpSpecFuns", 14, 7, 1, False, "", False) & strAlias & ":" & strAbsPath & "'.")

            End If

            sMiddle = rXdU.GetExtSegmentRefInDoc(objExtSegment, objMappToApp, objAppDocDef1)

            ' The given path is replaced by the segment reference computed within the external
            ' document.
            objMappToElem.setAttribute("ref", ":" & strAlias & ":" & sMiddle)

            ' Copy the dad-info attribute of the segment node to the parent of the mapp-to.
            If Not IsDBNull(objExtSegment.getAttribute("dad-info")) Then

                ' dad-info goes on the element holding the mapp-to, not on the mapp-to itself.
                rpU.SetAttribute(objMappToElem.parentNode, "dad-info", CStr(objExtSegment.getAttribute("dad-info")), "")

            End If

            ' Here we set the other attributes of the segment node.
            If Not IsDBNull(objExtSegment.getAttribute("nsp")) Then

                objMappToElem.setAttribute("nsp", objExtSegment.getAttribute("nsp"))

            End If

            If Not IsDBNull(objExtSegment.getAttribute("node")) Then

                objMappToElem.setAttribute("node", objExtSegment.getAttribute("node"))

            End If

            If Not IsDBNull(objExtSegment.getAttribute("union")) Then

                objMappToElem.setAttribute("union", objExtSegment.getAttribute("union"))

            End If

            GetExternalResRef = True

        End If

        On Error GoTo 0
        Exit Function
        '
ErrHandler:
        mobjError.Description = Err.Description

        On Error GoTo 0
    End Function

#End Region

End Class
