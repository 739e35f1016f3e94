' Keeps a history DAD XML tree in step with newly built document descriptions.
' InitializeOnlyForInstace walks the DAD, DocumentGroup/document, array and field levels alongside
' a history tree and calls rpU.MarkingOnlyFor on each matching history node, failing at the first
' one that has no counterpart. EstablishDocInHstDad copies a whole new document into the history
' under its DocumentGroup. GetThroughDoc merges a new document into an existing history document
' array by array and hands each pair to GetThroughArray. Both draw fresh array ids from the shared
' counter mlngNewHistId and stamp versions from rpSettings.ConfigVer.WholeVersCode.
Option Compare Text
Option Strict Off
Option Explicit On

Imports System.IO
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Partial Friend Class CblvCrdMaster
    Implements _CMainCLASS

    ' ================================================================
    '   class CblvCardMaster (Master data interface) - Grid
    ' ================================================================
    '   file:       RepCblvCrdMaster.cls
    '   meaning:    CblvCrdMaster-class definition
    ' ================================================================

    '========================================================================================
    '=                WITH THIS DOCUMENT INITIALIZES ONLY ADDED ARRAYS                      =
    '========================================================================================

    Private Function InitializeOnlyForInstace(ByRef objLastButOneParElement As MSXML2.IXMLDOMElement, ByRef objHstParElement As MSXML2.IXMLDOMElement) As Boolean
        Dim strIdName       As String
        Dim strXpath        As String
        Dim objDADHstNds    As MSXML2.IXMLDOMNodeList
        Dim objDADHstNd     As MSXML2.IXMLDOMElement
        Dim objRezElement   As MSXML2.IXMLDOMElement
        Dim mboolIsDADDoc   As Boolean

        ' The result starts as False, so every early Exit Function reports failure.
        InitializeOnlyForInstace = False
        mboolIsDADDoc = False

        ' With no parent given, the DAD is loaded from "ver-hist" first and then "history". The
        ' parameter is ByRef, so the caller's variable receives the loaded document element.
        If objLastButOneParElement Is Nothing Then
            Dim objDAD As CdatDAD
            Dim mboolRez As Boolean
            objDAD = New CdatDAD
            mboolRez = objDAD.Load("ver-hist", True)
            If Not mboolRez Then
                mboolRez = objDAD.Load("history", False)
            End If
            ' If both loads fail, the history parent is marked with True and the loader's error is
            ' copied into mobjError.
            If Not mboolRez Then
                ' This is error
                rpU.MarkingOnlyFor(objHstParElement, True)
                mobjError.AdoptContent(objDAD.RpError)
                Exit Function
            End If
            ' objDAD is Opened. get DocumentElement:
            objLastButOneParElement = objDAD.DocumentElement
        End If
        ' Option Compare Text makes these Case matches case-insensitive. Documents are matched by
        ' name, arrays by id and fields by name. Only the first two levels set mboolIsDADDoc and
        ' recurse, so fields are the leaves.
        Select Case objLastButOneParElement.nodeName
            Case "DAD"
                strXpath = "DocumentGroup/document"
                strIdName = "name"
                mboolIsDADDoc = True
            Case "document"
                strXpath = "array"
                strIdName = "id"
                mboolIsDADDoc = True
            Case "array"
                strXpath = "field"
                strIdName = "name"

            Case Else
                Exit Function
        End Select

        ' Only children that carry the key attribute are paired. For example, array id="100003" is
        ' looked up in the history as array[@id='100003'].
        objDADHstNds = objLastButOneParElement.selectNodes(strXpath & "[@" & strIdName & "]")
        For Each objRezElement In objDADHstNds
            objDADHstNd = objHstParElement.selectSingleNode(strXpath & "[@" & strIdName & "='" & objRezElement.getAttribute(strIdName) & "']")
            ' A missing counterpart stops the walk with False, and siblings that were already
            ' marked keep their marks.
            If objDADHstNd Is Nothing Then Exit Function
            rpU.MarkingOnlyFor(objDADHstNd, False)

            If mboolIsDADDoc Then
                If Not InitializeOnlyForInstace(objRezElement, objDADHstNd) Then Exit Function
            End If

        Next

        InitializeOnlyForInstace = True

    End Function
    ' ================================================================
    '                   class CblvCardMaster interanl methods
    ' ================================================================


    Private Function EstablishDocInHstDad(ByRef objNewDocElm As MSXML2.IXMLDOMElement, _
                                          ByRef objHistDOM As MSXML2.DOMDocument60, _
                                          ByRef objWrkDocElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        Dim objRezDocElem       As MSXML2.IXMLDOMElement
        Dim objHstParElement    As MSXML2.IXMLDOMElement
        Dim objHstDocElem       As MSXML2.IXMLDOMElement
        Dim objHstArrs          As MSXML2.IXMLDOMNodeList
        Dim objHstArr           As MSXML2.IXMLDOMElement
        Dim strStartVers        As String

        ' The history groups documents under a DocumentGroup with the same name as the new
        ' document's parent; the group is created when it is absent.
        objHstParElement = objHistDOM.selectSingleNode("/DAD/DocumentGroup[@name='" & rpU.GetAttribute(objNewDocElm.parentNode, "name") & "']")
        If objHstParElement Is Nothing Then
            objHstParElement = objHistDOM.documentElement.appendChild(objHistDOM.createElement("DocumentGroup"))
            objHstParElement.setAttribute("name", rpU.GetAttribute(objNewDocElm.parentNode, "name"))
        End If
        ' A deep clone is appended, so the new document itself stays in its own tree.
        objRezDocElem = objHstParElement.appendChild(objNewDocElm.cloneNode(True))
        strStartVers = rpSettings.ConfigVer.WholeVersCode
        objHstArrs = objRezDocElem.selectNodes("./array")
        ' Each array takes the next counter value. With the counter at N, the first array gets N
        ' and the second N+1, and the counter ends at N+2. From-version and to-version both start
        ' at the current version code.
        For Each objHstArr In objHstArrs
            RenumberOneArrId(objRezDocElem, objHstArr.getAttribute("id"), CStr(mlngNewHistId), objWrkDocElem)
            mlngNewHistId += 1
            objHstArr.setAttribute("from-version", strStartVers)
            objHstArr.setAttribute("to-version", strStartVers)
        Next
        EstablishDocInHstDad = objRezDocElem
        rpU.MarkingOnlyFor(objRezDocElem, False)

    End Function

    Private Function GetThroughDoc(ByRef objNewDocElm As MSXML2.IXMLDOMElement, _
                                   ByRef objHstDocElm As MSXML2.IXMLDOMElement, _
                                   ByRef objWrkDocElem As MSXML2.IXMLDOMElement) As Boolean
        Dim objArr              As MSXML2.IXMLDOMNodeList
        Dim objFld              As MSXML2.IXMLDOMNodeList
        Dim objHstArr           As MSXML2.IXMLDOMElement
        Dim objNewArr           As MSXML2.IXMLDOMElement
        Dim strTblName          As String
        Dim strArrId            As String
        Dim strJoinId           As String
        Dim booIsNewArr         As Boolean
        Dim strErrorCode        As String
        Dim booRunExists        As Boolean

        strTblName = rpU.GetAttribute(objNewDocElm, "name")
        strJoinId = ""

        ' Document-level attributes are copied over on every merge. Removable and trash-only go
        ' through SetFullAttribute.
        objHstDocElm.setAttribute("app-type", rpU.GetAttribute(objNewDocElm, "app-type"))
        objHstDocElm.setAttribute("app-folder", rpU.GetAttribute(objNewDocElm, "app-folder"))
        rpU.SetFullAttribute(objHstDocElm, "removable", rpU.GetAttribute(objNewDocElm, "removable"), False, False, 0)
        rpU.SetFullAttribute(objHstDocElm, "trash-only", rpU.GetAttribute(objNewDocElm, "trash-only"), False, False, 0)

        ' Under Option Compare Text, "TRUE" also matches. When the flag is off, the attribute is
        ' removed. The IsDBNull test is needed because MSXML getAttribute returns Null for a
        ' missing attribute.
        If rpU.GetAttribute(objNewDocElm, "users-register") = "true" Then
            objHstDocElm.setAttribute("users-register", "true")
        Else
            If Not IsDBNull(objHstDocElm.getAttribute("users-register")) Then _
                objHstDocElm.removeAttribute("users-register")
        End If

        rpU.MarkingOnlyFor(objHstDocElm, False)
        objArr = objNewDocElm.selectNodes("./array")
        For Each objNewArr In objArr

            ' Basic arrays are paired by table alone. Other arrays are paired through the xjoin
            ' value of their first nonzero p-field. The history array must have a p-field with
            ' that xjoin and xds-id 0, plus the same distance and table, and basic='False'.
            If VB.LCase(objNewArr.getAttribute("basic")) = "true" Then
                objHstArr = objHstDocElm.selectSingleNode("./array[@table='" & objNewArr.getAttribute("table") & "']")
            Else
                strJoinId = objNewArr.selectSingleNode("./field[@xjoin!=0 and starts-with(@name, 'p')]/@xjoin").text
                objHstArr = objHstDocElm.selectSingleNode("array[field[@xjoin='" & strJoinId & "' and @xds-id=0 and starts-with(@name, 'p')] and @distance='" & objNewArr.getAttribute("distance") & "' and @table='" & objNewArr.getAttribute("table") & "' and @basic='False']")
            End If
            If rpU.GetAttribute(objHstArr, "clone") = "not-used" Then
                objHstArr.setAttribute("clone", "used")
            End If
            strArrId = objNewArr.getAttribute("id")
            ' Ids below 100000 count as new. For example, "57" is new, while "100002" has already
            ' been numbered by the history.
            booIsNewArr = (rpU.ConvStrToLng(strArrId) < 100000)
            booRunExists = False
            ' There are four cases. An existing id with no match is an error only if the history
            ' already holds that id; otherwise the array is added. A new id with no match is
            ' renumbered and added. A new id with a match adopts the history id. An existing id
            ' with a match must equal it.
            If Not booIsNewArr And objHstArr Is Nothing Then
                'Let consider that this error is already corrected (an hour ago error, really):
                If Not objHstDocElm.selectSingleNode("./array[@id='" & strArrId & "']") Is Nothing Then
                    strErrorCode = rpLang("CblvCrdMaster", 5, 9, 1, False, "", False)
                    GoTo error_labl
                Else
                    objHstArr = AddArrayAtRightPositInHist(objHstDocElm, objNewArr)
                    booRunExists = True
                End If
            ElseIf objHstArr Is Nothing Then
                ' Both trees are renumbered to the same counter value so the new and history
                ' arrays share one id afterwards.
                RenumberOneArrId(objNewDocElm, strArrId, CStr(mlngNewHistId), objWrkDocElem)
                RenumberOneArrId(objHstDocElm, strArrId, CStr(mlngNewHistId), objWrkDocElem)
                mlngNewHistId = mlngNewHistId + 1
                objHstArr = AddArrayAtRightPositInHist(objHstDocElm, objNewArr)
                booRunExists = True
            ElseIf booIsNewArr Then
                RenumberOneArrId(objNewDocElm, strArrId, objHstArr.getAttribute("id"), objWrkDocElem)
            Else
                ' A numbered array that pairs with a history array under a different id is
                ' rejected.
                If strArrId <> objHstArr.getAttribute("id") Then
                    strErrorCode = rpLang("CblvCrdMaster", 5, 10, 1, False, "", False)
                    GoTo error_labl
                End If
            End If

            ' booRunExists tells GetThroughArray whether the history array was just created in
            ' this pass.
            If Not GetThroughArray(objNewArr, objHstArr, objWrkDocElem, booRunExists) Then
                Exit Function
            End If
        Next

        ' The document is stamped with the current version and its off flag is cleared.
        objHstDocElm.setAttribute("updated-at", rpSettings.ConfigVer.WholeVersCode)
        If Not objHstDocElm.getAttributeNode("off") Is Nothing Then
            objHstDocElm.removeAttribute("off")
        End If
        ' Arrays and fields whose updated-at differs from the current version code are switched
        ' off, so anything not stamped during this merge ends up off="true". Nodes that are
        ' already off are skipped.
        objArr = objHstDocElm.selectNodes("array[not(@off[.='true']) and not(@updated-at[.='" & rpSettings.ConfigVer.WholeVersCode & "'])]")
        For Each objHstArr In objArr
            objHstArr.setAttribute("off", "true")
        Next
        objFld = objHstDocElm.selectNodes("array/field[not(@off[.='true']) and not(@updated-at[.='" & rpSettings.ConfigVer.WholeVersCode & "'])]")
        For Each objHstArr In objFld
            objHstArr.setAttribute("off", "true")
        Next

        GetThroughDoc = True
        Exit Function

' GetThroughDoc was never set True, so it returns False. mobjError gets error 159, the localized
' reason together with the document name and join key, and a reference that selects the document
' by name.
error_labl:
        With mobjError
            .ClassName = "CblvCrdMaster"
            .Description = strErrorCode & rpLang("CblvCrdMaster", 5, 11, 1, False, "", False) & vbNewLine & _
                           rpLang("CblvCrdMaster", 5, 11, 2, False, "", False) + objNewDocElm.getAttribute("name") + vbNewLine + _
                           rpLang("CblvCrdMaster", 5, 11, 3, False, "", False) + strJoinId
            .Number = 159
            .ProcedureName = "GetThroughDoc"
            .Reference = rXdU.XdsFinalDocRef & "[name='" & objNewDocElm.getAttribute("name") & "']"
        End With
    End Function

End Class
