' Helpers for DAD definitions held in MSXML documents. They build slash-separated id paths by
' following array key-prev links up to the root marker 0, resolve fdk join fields, format ids as
' five hex digits and split strings. The larger routines merge changed document definitions from
' one DAD DOM into another, stamp history arrays with the current version code, and prepare a
' cloned definition by marking nodes and stripping version attributes. Path and join lookups read
' the shared RpTransfer.rpCreatingDADs.DAD document. Several routines leave a failure message in
' mstrError, which callers read through sError.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Friend Class CReplicDadUtilities
    ''' <summary>
    ''' Set by the merge, version-stamping and cloning routines and never reset, so it can still
    ''' hold an older message after a later success.
    ''' </summary>
    Private mstrError As String = ""
    Private Const DAD_DOC_REF As String = "/DAD/DocumentGroup/document"


    ''' <summary>
    ''' Builds the path by prepending each array's key-prev id until 0 is reached. For example,
    ''' array 5 with key-prev 3, and array 3 with key-prev 0, gives "/3/5". Every id in the chain
    ''' must exist as an array in the creating DAD. An empty id returns an empty string.
    ''' </summary>
    Public Function GetElementDADPath(ByRef strDADId As String) As String
        Dim strDadPath As String
        Dim strPrevId As String

        GetElementDADPath = ""
        If strDADId = "" Then
            Exit Function
        End If

        strDadPath = "/" & strDADId

        strPrevId = RpTransfer.rpCreatingDADs.DAD.selectSingleNode("/DAD/DocumentGroup/document/array[@id='" & strDADId & "']/@key-prev").text
        Do While Not strPrevId = "0"
            strDadPath = "/" & strPrevId & strDadPath
            strPrevId = RpTransfer.rpCreatingDADs.DAD.selectSingleNode("/DAD/DocumentGroup/document/array[@id='" & strPrevId & "']/@key-prev").text
        Loop

        GetElementDADPath = strDadPath

    End Function

    ''' <summary>
    ''' Does the same walk as GetElementDADPath, but starts from the field's parent array and
    ''' follows sibling arrays inside that field's own document. It therefore works on whatever DOM
    ''' holds the node.
    ''' </summary>
    Public Function GetFieldNodeDADPath(ByRef objFieldNode As MSXML2.IXMLDOMNode) As String
        Dim strDadPath As String, strPrevId As String
        Dim objElementNode As MSXML2.IXMLDOMElement

        objElementNode = objFieldNode.parentNode
        strDadPath = "/" & objElementNode.getAttribute("id")
        strPrevId = objElementNode.getAttribute("key-prev")
        Do Until strPrevId = "0"
            objElementNode = objElementNode.selectSingleNode("../array[@id='" & strPrevId & "']")
            strDadPath = "/" & strPrevId & strDadPath
            strPrevId = objElementNode.getAttribute("key-prev")
        Loop
        GetFieldNodeDADPath = strDadPath

    End Function

    ''' <summary>
    ''' Finds the first field, in document order, whose xjoin equals the segment id and whose name
    ''' starts with fdk, and returns that field's join attribute.
    ''' </summary>
    Public Function GetForeignDADId(ByRef strSegmentID As Object) As String
        GetForeignDADId = RpTransfer.rpCreatingDADs.DAD.selectSingleNode("/DAD/DocumentGroup/document/array/field[@xjoin='" & strSegmentID & "' and starts-with(@name,'fdk')]/@join").text
    End Function

    ''' <summary>
    ''' Uses the same field match as GetForeignDADId but returns the id of the array that holds the
    ''' field.
    ''' </summary>
    Public Function GetFdkDADId(ByRef strKeySegmentID As Object) As String
        GetFdkDADId = RpTransfer.rpCreatingDADs.DAD.selectSingleNode("/DAD/DocumentGroup/document/array/field[@xjoin='" & strKeySegmentID & "' and starts-with(@name,'fdk')]/../@id").text
    End Function
    ''' <summary>
    ''' Writes the value as exactly five lowercase hex digits, dividing by 16^4 down to 16^0. For
    ''' 300 the quotients are 0, 0, 1 (remainder 44), 2 (remainder 12) and 12, giving "0012c". A
    ''' quotient outside 0 to 15, as from values of 16^5 or more or from negatives, is written as
    ''' "0".
    ''' </summary>
    Public Function ConvertDadIdToHexaVal(ByRef lngDecVal As Integer) As String
        Dim strHexaVal As String
        Dim lngDec As Integer
        Dim lngDiv As Integer, inti As Short

        strHexaVal = ""

        lngDiv = 65536
        lngDec = lngDecVal

        For inti = 5 To 1 Step -1
            strHexaVal = strHexaVal & GetHexaCode(lngDec \ lngDiv)
            lngDec = lngDec Mod lngDiv
            lngDiv = lngDiv \ 16
        Next inti
        ConvertDadIdToHexaVal = strHexaVal

    End Function

    ''' <summary>
    ''' Digits 0 to 9 are returned through implicit number-to-string conversion, which Option Strict
    ''' Off allows.
    ''' </summary>
    Private Function GetHexaCode(ByRef lngNo As Integer) As String

        If lngNo >= 0 And lngNo < 10 Then
            GetHexaCode = lngNo
        Else
            Select Case lngNo
                Case 10
                    GetHexaCode = "a"
                Case 11
                    GetHexaCode = "b"
                Case 12
                    GetHexaCode = "c"
                Case 13
                    GetHexaCode = "d"
                Case 14
                    GetHexaCode = "e"
                Case 15
                    GetHexaCode = "f"
                Case Else
                    GetHexaCode = "0"
            End Select
        End If

    End Function

    ''' <summary>
    ''' Returns one character at a 1-based position, or an empty string past the end.
    ''' </summary>
    Public Function Ch(ByRef Str_Renamed As String, Optional ByRef Pos As Integer = 1) As String
        Return Mid(Str_Renamed, Pos, 1)
    End Function

    ''' <summary>
    ''' Consumes Src up to the first Sep. For Src "a,b,c" and Sep "," it returns "a" and leaves
    ''' "b,c" in Src. Without Sep the whole string is returned and Src is emptied. Matching is
    ''' case-insensitive under Option Compare Text.
    ''' </summary>
    Public Function ReadUntil(ByRef Src As String, ByRef Sep As String) As String
        Dim Pos As Integer

        Pos = InStr(Src, Sep)
        If Pos = 0 Then
            ReadUntil = Src
            Src = ""
        Else
            ReadUntil = Left(Src, Pos - 1)
            Src = Right(Src, Len(Src) - Pos + 1 - Len(Sep))
        End If
    End Function

    ''' <summary>
    ''' Mirrors ReadUntil from the end: for "a,b,c" it returns "c" and leaves "a,b" in Src.
    ''' </summary>
    Public Function ReadUntilRev(ByRef Src As String, ByRef Sep As String) As String
        Dim Pos As Integer

        Pos = InStrRev(Src, Sep, -1, CompareMethod.Text)
        If Pos = 0 Then
            ReadUntilRev = Src
            Src = ""
        Else
            ReadUntilRev = Right(Src, Len(Src) - Pos + 1 - Len(Sep))
            Src = Left(Src, Pos - 1)
        End If
    End Function

    ''' <summary>
    ''' Copies each document listed in ChangedDocTypes from objFromDadDom into objToDadDom,
    ''' replacing a same-named document in place or appending a new one. It then prunes target
    ''' documents absent from the source unless blnUnremovableHistoryFile is set. Returns False if
    ''' either DOM has no root, or if a changed type exists only in the target.
    ''' </summary>
    Public Function MoveUpdatedDocsToDad(ByRef objFromDadDom As MSXML2.DOMDocument60, ByRef objToDadDom As MSXML2.DOMDocument60, Optional ByVal blnUnremovableHistoryFile As Boolean = False) As Boolean
        Dim objOldDadDoc As MSXML2.IXMLDOMElement
        Dim objNewDadDoc As MSXML2.IXMLDOMElement
        Dim objNewDadDocGroup As MSXML2.IXMLDOMElement
        Dim objOldDocPosition As MSXML2.IXMLDOMElement
        Dim objNodeList As MSXML2.IXMLDOMNodeList
        Dim astrChangedDocTypes() As String
        Dim lngi As Long

        Dim objXmlElement As MSXML2.IXMLDOMElement

        MoveUpdatedDocsToDad = False
        If objFromDadDom Is Nothing Or objToDadDom Is Nothing Then Exit Function
        If objFromDadDom.documentElement Is Nothing Or objToDadDom.documentElement Is Nothing Then Exit Function

        ' Clears markers left by an earlier run, so only documents copied in this call count as
        ' updated during pruning below.
        objNodeList = objToDadDom.selectNodes("/DAD/DocumentGroup/document[@updating]")
        For Each objXmlElement In objNodeList
            objXmlElement.removeAttribute("updating")
        Next

        If Not objFromDadDom.documentElement.getAttributeNode("the-biggest-id") Is Nothing Then
            objToDadDom.documentElement.setAttribute("the-biggest-id", objFromDadDom.documentElement.getAttribute("the-biggest-id"))
        End If

        astrChangedDocTypes = RpTransfer.rpSettings.ConfigVer.ChangedDocTypes
        For lngi = 0 To UBound(astrChangedDocTypes)
            objOldDadDoc = objFromDadDom.selectSingleNode("/DAD/DocumentGroup/document[@name='" & astrChangedDocTypes(lngi) & "']")
            objNewDadDoc = objToDadDom.selectSingleNode("/DAD/DocumentGroup/document[@name='" & astrChangedDocTypes(lngi) & "']")
            If Not objOldDadDoc Is Nothing Then
                ' The mark is set on the source before cloning, so the copy carries updating and
                ' survives pruning. The source DOM stays marked as well.
                objOldDadDoc.setAttribute("updating", "")
                If objNewDadDoc Is Nothing Then
                    ' The target group is matched by the name of the source document's group.
                    objNewDadDocGroup = objToDadDom.selectSingleNode("/DAD/DocumentGroup[@name='" & RpTransfer.rpU.GetAttribute(objOldDadDoc.parentNode, "name") & "']")
                    ' *** 070316 - changed to add Document Element to the end, in case last DAD segment is missing ***
                    If objNewDadDocGroup Is Nothing Then
                        objNewDadDocGroup = objToDadDom.selectSingleNode("/DAD/DocumentGroup[position()=last()]")
                    End If
                    ' If the target has no DocumentGroup at all, the document is not copied.
                    If Not objNewDadDocGroup Is Nothing Then objNewDadDoc = objNewDadDocGroup.appendChild(objOldDadDoc.cloneNode(True))
                Else
                    ' Inserting the clone before the old node and then removing the old one keeps
                    ' the document at its original position in the group.
                    objOldDocPosition = objNewDadDoc.parentNode.insertBefore(objOldDadDoc.cloneNode(True), objNewDadDoc)
                    objNewDadDoc.parentNode.removeChild(objNewDadDoc)
                    objNewDadDoc = objOldDocPosition
                End If
            ElseIf Not objNewDadDoc Is Nothing Then
                ' Exits here with earlier types already replaced, so the target may be only partly
                ' updated.
                mstrError = RpTransfer.rpLang("CReplicDadUtilities", 1, 2, 1, False, "", False) & _
                    astrChangedDocTypes(lngi) & _
                    RpTransfer.rpLang("CReplicDadUtilities", 1, 2, 2, False, "", False)
                Exit Function
            End If
        Next

        If Not blnUnremovableHistoryFile Then
            ' Only documents with a name attribute are candidates, and those also present by name
            ' in the source are kept.
            objNodeList = objToDadDom.selectNodes("/DAD/DocumentGroup/document[not(@updating) and @name]")
            For Each objNewDadDoc In objNodeList
                If objFromDadDom.selectSingleNode("/DAD/DocumentGroup/document[@name='" & objNewDadDoc.getAttribute("name") & "']") Is Nothing Then
                    objNewDadDoc.parentNode.removeChild(objNewDadDoc)
                End If
            Next
        End If
        MoveUpdatedDocsToDad = True
    End Function

    ''' <summary>
    ''' For every array in the new DAD, finds the array with the same id in the same-named history
    ''' document and sets its to-version to the current whole version code. A missing document or
    ''' array fails with a message unless blnSkipMissingNodes is set, in which case it is ignored.
    ''' On failure, arrays already stamped keep the new value.
    ''' </summary>
    Public Function UpdateToVersionAttribs(ByVal objHstDAD As MSXML2.DOMDocument60, ByVal objNewDAD As MSXML2.DOMDocument60, Optional ByVal blnSkipMissingNodes As Boolean = False) As Boolean
        Dim objNodeList, objArrayNodeList As MSXML2.IXMLDOMNodeList
        Dim objDocElement, objArrayElement, objHstArrayElement, objHstDadDoc As MSXML2.IXMLDOMElement
        Dim strFocusVersion As String

        strFocusVersion = RpTransfer.rpSettings.ConfigVer.WholeVersCode

        objNodeList = objNewDAD.selectNodes(DAD_DOC_REF)

        For Each objDocElement In objNodeList
            objHstDadDoc = objHstDAD.selectSingleNode("/DAD/DocumentGroup/document[@name='" & objDocElement.getAttribute("name") & "']")
            If objHstDadDoc Is Nothing And Not blnSkipMissingNodes Then
                mstrError = RpTransfer.rpLang("CblvCrdMaster", 5, 12, 1, False, "", False) & objDocElement.getAttribute("name")
                Return False
            End If

            If Not objHstDadDoc Is Nothing Then
                objArrayNodeList = objDocElement.selectNodes("array")
                For Each objArrayElement In objArrayNodeList
                    ' The id is inserted unquoted, so the XPath compares it as a number.
                    objHstArrayElement = objHstDadDoc.selectSingleNode("array[@id=" & objArrayElement.getAttribute("id") & "]")
                    If objHstArrayElement Is Nothing And Not blnSkipMissingNodes Then
                        mstrError = RpTransfer.rpLang("CblvCrdMaster", 5, 12, 1, False, "", False) & objDocElement.getAttribute("name") & " & array/@id=" & objArrayElement.getAttribute("id")
                        Return False
                    End If

                    If Not objHstArrayElement Is Nothing Then
                        objHstArrayElement.setAttribute("to-version", strFocusVersion)
                    End If
                Next
            End If
        Next

        Return True

    End Function

    ''' <summary>
    ''' Loads the cloned definition when no DOM is passed; because the parameter is ByRef, the
    ''' caller's variable then receives the loaded DOM. Every array and field is marked
    ''' clone=not-used, and from-version, to-version and updated-at are stripped unless
    ''' blnSkipVersionAttsRemoving is set. Returns the root element, or Nothing with sError set if
    ''' loading fails.
    ''' </summary>
    Public Function GetClonedHistoryWashedDef(Optional ByRef objLoadedDom As MSXML2.DOMDocument60 = Nothing, Optional ByVal blnSkipVersionAttsRemoving As Boolean = False) As MSXML2.IXMLDOMElement

        Dim objClonedHstDat As CdatDAD
        Dim objNodeList As MSXML2.IXMLDOMNodeList
        Dim objXmlElement As MSXML2.IXMLDOMElement


        GetClonedHistoryWashedDef = Nothing

        If objLoadedDom Is Nothing Then
            objClonedHstDat = New CdatDAD
            If Not objClonedHstDat.Load("cloned", False) Then
                mstrError = objClonedHstDat.RpError.Description
                Exit Function
            End If
            objLoadedDom = objClonedHstDat.DOM
        End If

        objNodeList = objLoadedDom.selectNodes("/DAD/DocumentGroup/document/array")
        For Each objXmlElement In objNodeList
            objXmlElement.setAttribute("clone", "not-used")
        Next

        objNodeList = objLoadedDom.selectNodes("/DAD/DocumentGroup/document/array/field")
        For Each objXmlElement In objNodeList
            objXmlElement.setAttribute("clone", "not-used")
        Next

        If Not blnSkipVersionAttsRemoving Then
            ' The // step matches elements at any depth below each document, including its arrays
            ' and fields.
            objNodeList = objLoadedDom.selectNodes("/DAD/DocumentGroup/document//*[@from-version]")
            For Each objXmlElement In objNodeList
                objXmlElement.removeAttribute("from-version")
            Next

            objNodeList = objLoadedDom.selectNodes("/DAD/DocumentGroup/document//*[@to-version]")
            For Each objXmlElement In objNodeList
                objXmlElement.removeAttribute("to-version")
            Next

            objNodeList = objLoadedDom.selectNodes("/DAD/DocumentGroup/document//*[@updated-at]")
            For Each objXmlElement In objNodeList
                objXmlElement.removeAttribute("updated-at")
            Next
        End If
        GetClonedHistoryWashedDef = objLoadedDom.documentElement

    End Function

    ''' <summary>
    ''' Passes an only-for predicate to RpTransfer.rpU.RemoveChildren for fields, then arrays, then
    ''' documents.
    ''' </summary>
    Public Sub ClearOnlyForMarkedNodes(ByRef objDadDocElement As MSXML2.IXMLDOMElement)

        Dim strOnlyForCondition As String

        ' Matches nodes with no only-for attribute containing the basic customer instance type
        ' wrapped in parentheses; nodes without any only-for attribute match too.
        strOnlyForCondition = "[not(@only-for[contains(., '(" & RpTransfer.rpSettings.AppSettings.BasicCustomerInstanceType & ")')])]"
        If Not strOnlyForCondition = "" Then
            Exit Sub
        End If

        RpTransfer.rpU.RemoveChildren(objDadDocElement, "/DAD/DocumentGroup/document/array/field" & strOnlyForCondition)
        RpTransfer.rpU.RemoveChildren(objDadDocElement, "/DAD/DocumentGroup/document/array" & strOnlyForCondition)
        RpTransfer.rpU.RemoveChildren(objDadDocElement, DAD_DOC_REF & strOnlyForCondition)

    End Sub

    ''' <summary>
    ''' Lets callers build queries from the same document path used in this class.
    ''' </summary>
    Public ReadOnly Property DadDocRef() As String
        Get
            DadDocRef = DAD_DOC_REF
        End Get
    End Property

    ''' <summary>
    ''' Holds the message from the most recent failure and is not cleared by later successful calls.
    ''' </summary>
    Public ReadOnly Property sError() As String
        Get
            sError = mstrError
        End Get
    End Property
End Class
