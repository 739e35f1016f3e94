' Resolves identifiers against the DAD document held in mobjDAD and turns foreign-key references
' into SQL JOIN clauses appended to mstrJoins. Array and field lookups first search the document
' part selected by mstrDADWayDocPart and then fall back to wider scopes of the whole DAD.
' GetKeyDadPathByXId builds a slash path by following each array's previous attribute up to the
' root. Failures are recorded in mobjError, which callers read through RpError. The constructor
' loads the table-name prefix and suffix that ParseFrgnKey wraps around every joined table. With
' Option Compare Text, string tests such as the id checks and Select Case on the first character
' ignore case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports sellaVan.quavarelEndog
Imports VB = Microsoft.VisualBasic
Imports MSXML2

Partial Friend Class CblvCrpSelectNode

    Private mblnApplyToRT_ As Boolean = False ' True if selection applies to Real Time Database

    '''RpError
    Private mobjError As New CError

    '''Built destination DAD document
    Private mobjDAD As New CdatDAD

    ''' <summary>
    ''' Returns the alias.field reference produced by ParseItem for strFdk. strPdk must split on "/"
    ''' into exactly four parts, and the third part is the target array id. For example,
    ''' "a/b/000123/c" with no strDescAlias yields alias T000123 and appends "LEFT JOIN
    ''' &lt;prefix&gt;table&lt;suffix&gt; as T000123 ON &lt;ref&gt; = T000123.pdk". strJoinType is
    ''' ByRef, so a caller passing "" gets "LEFT" back.
    ''' </summary>
    Private Function ParseFrgnKey(ByRef strFdk As String, ByRef strPdk As String, Optional ByRef strJoinType As String = "", Optional ByRef strDescAlias As String = "") As String
        Dim objArray As IXMLDOMElement
        Dim strTable As String
        Dim astrPdk() As String
        Dim strTabAlias As String
        Dim strAlias As String
        Dim strFieldName As String

        ' ParseItem runs before On Error, so anything it raises reaches the caller unwrapped. An
        ' error it only records in mobjError is re-raised below, so the handler can add this key's
        ' context.
        ParseFrgnKey = ParseItem(strFdk, True, strDescAlias, "", "", False)
        On Error GoTo ErrorHandler
        If mobjError.Number <> 0 Then
            Err.Raise(1, "", mobjError.Description)
        End If

        strTabAlias = rpU.SubstrBefore(ParseFrgnKey, ".")
        strFieldName = rpU.SubstrAfter(ParseFrgnKey, ".")

        astrPdk = Split(strPdk, "/", -1, CompareMethod.Text)
        ' UBound 3 means exactly four "/" parts. Any other count is raised and then reported
        ' through the handler.
        If Not (UBound(astrPdk, 1) = 3) Then
            Err.Raise(1, "", rpLang("CblvCrpSelectNode", 1, 9, 1, False, "", False))
        End If

        If strDescAlias = "" Then
            strAlias = "T" & astrPdk(2)
            objArray = GetArrayFromID(astrPdk(2), False)
        Else
            ' With a descriptor alias, the table comes from the array named by that descriptor's
            ' key-prev attribute and is aliased "D" plus the descriptor. The ON clause still
            ' compares against T plus the third pdk part.
            strAlias = "D" & strDescAlias
            objArray = GetArrayFromID(strDescAlias, False)
            objArray = GetArrayFromID(rpU.GetAttribute(objArray, "key-prev"), False)
        End If

        If objArray Is Nothing Then
            Err.Raise(2, "", rpLang("CblvCrpSelectNode", 1, 10, 1, False, "", False))
        End If

        ' The prefix and suffix are read from settings in Class_Initialize_Renamed, so that must
        ' run before any join is built.
        strTable = mstrInsBefTabNm & objArray.getAttribute("table") & mstrInsAftTabNm

        If strJoinType = "" Then
            strJoinType = "LEFT"
        End If

        rpU.AddStringToArray(mstrJoins, strJoinType & " JOIN " & strTable & " as " & strAlias & " ON " & ParseFrgnKey & " = T" & astrPdk(2) & ".pdk", True, False, False)

        Exit Function

' Errors are not rethrown. mobjError gets number 442 with strFdk, the underlying message and the
' segment path, and the function returns whatever value it already held. Callers must check
' RpError.Number.
ErrorHandler:
        With mobjError
            .ClassName = "CblvCrpSelectNode"
            .Description = rpLang("CblvCrpSelectNode", 1, 11, 1, False, "", False) & strFdk & rpLang("CblvCrpSelectNode", 1, 11, 2, False, "", False) & Err.Description & " (" & Err.Number & ")." & vbCrLf & rpLang("CblvCrpSelectNode", 1, 11, 3, False, "", False) & vbCrLf & rXdU.GetSegmentWayInXDS(mobjSelNdElm)
            .Number = 442
            .ProcedureName = "ParseFrgnKey"
        End With
    End Function

    ''' <summary>
    ''' Ids "000001" and "000002" always resolve to the first basic root array (previous=0) of the
    ''' users-register document, whatever blnFrgn is. With blnFrgn the whole DAD is searched.
    ''' Otherwise the document part is searched first and the whole DAD second.
    ''' </summary>
    Private Function GetArrayFromID(ByRef strID As String, Optional ByRef blnFrgn As Boolean = False) As IXMLDOMElement
        If strID = "000001" Or strID = "000002" Then
            GetArrayFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "[@users-register='true']/array[@previous=0 and @basic='True'][1]")
        ElseIf blnFrgn Then
            GetArrayFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array[@id='" & strID & "']")
        Else
            GetArrayFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & mstrDADWayDocPart & "/array[@id='" & strID & "']")
            If GetArrayFromID Is Nothing Then
                GetArrayFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array[@id='" & strID & "']")
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns "" when no basic array has the matching key field, or when strKeyType is not one of
    ''' p, a, f, k, s. For example, with type "p", segment "42" and matching array A3 whose previous
    ''' is A2, then A1, the result is "/A1/A2/A3/p42".
    ''' </summary>
    Private Function GetKeyDadPathByXId(ByRef strSegmentXdsId As String, ByRef strInDocName As String, Optional ByVal strKeyType As String = "p") As String
        Dim objArray As IXMLDOMElement
        Dim strQuery As String = rDdU.DadDocRef & "[@name='" & strInDocName & "']/array"

        GetKeyDadPathByXId = ""

        Select Case strKeyType
            Case "p"
                strQuery = strQuery & "[@basic = 'True' and field[@name = 'psk' and @xjoin = '" & strSegmentXdsId & "'] ]"
            Case "a"
                ' Attached keys (tak) only count on arrays whose distance is above 1.
                strQuery = strQuery & "[@basic = 'True' and field[@name = 'tak' and @xjoin = '" & strSegmentXdsId & "'] and @distance > 1 ]"
            Case "f"
                strQuery = strQuery & "[@basic = 'True' and field[starts-with(@name, 'fdk') and @xjoin = '" & strSegmentXdsId & "'] ]"
            Case "k", "s"
                strQuery = strQuery & "[@basic = 'True' and field[@name = 'fsk' and @xjoin = '" & strSegmentXdsId & "'] ]"
            Case Else
                Exit Function
        End Select

        objArray = mobjDAD.SelectSingleNode(strQuery)
        If Not objArray Is Nothing Then
            GetKeyDadPathByXId = "/" & strKeyType & strSegmentXdsId
            Do While Not objArray Is Nothing
                GetKeyDadPathByXId = "/" & objArray.getAttribute("id") & GetKeyDadPathByXId
                ' Moves to the sibling array whose id equals the current previous attribute. The
                ' loop ends when no sibling has that id, as at a root array.
                objArray = objArray.selectSingleNode("../array[@id='" & objArray.getAttribute("previous") & "']")
            Loop
        End If
    End Function

    ''' <summary>
    ''' The first character selects the field kind. Up to nine following characters give the xds-id
    ''' (for "e") or the xjoin value (for the key kinds with xds-id 0). For example, "e123" matches
    ''' xds-id 123 and "f42" matches an fdk* field joined to 42. Any other prefix returns Nothing.
    ''' </summary>
    Private Function GetFieldFromID(ByRef strID As String, Optional ByRef blnFrgn As Boolean = False) As IXMLDOMElement
        GetFieldFromID = Nothing

        Select Case Left(strID, 1)
            Case "e"
                GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & IIf(blnFrgn, "", mstrDADWayDocPart) & "/array/field[@xds-id='" & Mid(strID, 2, 9) & "']")
            Case "p"
                GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & IIf(blnFrgn, "", mstrDADWayDocPart) & "/array/field[@xds-id='0' and starts-with(@name, 'p') and @xjoin='" & Mid(strID, 2, 9) & "']")
            Case "f"
                GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & IIf(blnFrgn, "", mstrDADWayDocPart) & "/array/field[@xds-id='0' and starts-with(@name,'fdk') and @xjoin='" & Mid(strID, 2, 9) & "']")
            Case "s", "k"
                GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & IIf(blnFrgn, "", mstrDADWayDocPart) & "/array/field[@xds-id='0' and starts-with(@name,'fsk') and @xjoin='" & Mid(strID, 2, 9) & "']")
            Case "a"
                GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & IIf(blnFrgn, "", mstrDADWayDocPart) & "/array/field[@xds-id='0' and starts-with(@name,'tak') and @xjoin='" & Mid(strID, 2, 9) & "']")
        End Select

        ' Second tier: only arrays marked select='True' anywhere in the DAD.
        If GetFieldFromID Is Nothing Then
            Select Case Left(strID, 1)
                Case "e"
                    GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array[@select='True']/field[@xds-id='" & Mid(strID, 2, 9) & "']")
                Case "p"
                    GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array[@select='True']/field[@xds-id='0' and starts-with(@name, 'p') and @xjoin='" & Mid(strID, 2, 9) & "']")
                Case "f"
                    GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array[@select='True']/field[@xds-id='0' and starts-with(@name,'fdk') and @xjoin='" & Mid(strID, 2, 9) & "']")
                Case "s", "k"
                    GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array[@select='True']/field[@xds-id='0' and starts-with(@name,'fsk') and @xjoin='" & Mid(strID, 2, 9) & "']")
                Case "a"
                    GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array[@select='True']/field[@xds-id='0' and starts-with(@name,'tak') and @xjoin='" & Mid(strID, 2, 9) & "']")
            End Select
        Else
            ' The first tier's hit is kept, so the narrower scope wins when several fields match.
            Exit Function
        End If

        ' Last tier: any array in the whole DAD.
        If GetFieldFromID Is Nothing Then
            Select Case Left(strID, 1)
                Case "e"
                    GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array/field[@xds-id='" & Mid(strID, 2, 9) & "']")
                Case "p"
                    GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array/field[@xds-id='0' and starts-with(@name, 'p') and @xjoin='" & Mid(strID, 2, 9) & "']")
                Case "f"
                    GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array/field[@xds-id='0' and starts-with(@name,'fdk') and @xjoin='" & Mid(strID, 2, 9) & "']")
                Case "s", "k"
                    GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array/field[@xds-id='0' and starts-with(@name,'fsk') and @xjoin='" & Mid(strID, 2, 9) & "']")
                Case "a"
                    GetFieldFromID = mobjDAD.SelectSingleNode(rDdU.DadDocRef & "/array/field[@xds-id='0' and starts-with(@name,'tak') and @xjoin='" & Mid(strID, 2, 9) & "']")
            End Select
        End If
    End Function

    ''' <summary>
    ''' Only the document part is searched and there is no fallback. The result is Nothing when no
    ''' basic array shares objForArray's table.
    ''' </summary>
    Private Function GetBasicArray(ByRef objForArray As IXMLDOMElement) As IXMLDOMElement
        GetBasicArray = mobjDAD.SelectSingleNode(rDdU.DadDocRef & mstrDADWayDocPart & "/array[(@table='" & objForArray.getAttribute("table") & "') and (@basic='True')]")
    End Function

    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property

    Public ReadOnly Property SrcDocDefElm() As IXMLDOMElement
        Get
            SrcDocDefElm = mobjSrcDocDefElm
        End Get
    End Property


    Private Sub Class_Initialize_Renamed()
        ' Generated variable numbering starts at 100.
        mintVarNumber = 100

        mstrInsBefTabNm = rpSettings.AppSettings.CreatingDADInsBefTabName
        mstrInsAftTabNm = rpSettings.AppSettings.CreatingDADInsAftTabName
    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
