Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2


Partial Friend Class CblvCrpSelectNode

    '****** Element's variables ******'
    'Assist-select definitions element
    'Source Doc Def element
    'boolean, whether the modifications apply to RT_ table
    'string, string to insert before main table name 
    'string, string to insert after main table name 
    'boolean, whether the item has foreign path
    'variable number to generate the variable names
    '****** General's variables ******'
    'variable to store the main table name to use in the simple query
    'user joins found
    'user aliases
    'joins found

    Private Function GetExpressResultDtChar(ByRef strRcgExpress As String) As String
        '''<summary> 
        '''This method obtains the data type of an "rcg" expression
        '''</summary>
        '''<param name="strRcgExpress" type="string" paramType="in">
        '''Reference to the "rcg" express
        '''</param>
        '''<return>
        '''Returns a string with data type letter of the value returned of the operation
        '''</return>

        Dim strDtChar As String = ""
        Dim arrOperands() As String
        Dim strOperand As String
        Dim intOpnNumber As Int16, intOpnNumberToCash As Int16, intThenLevel As Int16
        Dim strIfOpns As String
        Dim strLastOperand As String = ""

        '--- Init
        arrOperands = Split(strRcgExpress, "~")
        '--- For each operand
        For intOpnNumber = 1 To UBound(arrOperands)
            '--- Get the cycle operand
            strOperand = arrOperands(intOpnNumber)
            ' The first character gives the operand kind. For "$", "a" and "r", the second
            ' character is the data type letter. "c", "m" and "j" end the scan at once.
            Select Case Left(strOperand, 1)
                '--- boolean
                Case "c"
                    strDtChar = "b"
                    Return strDtChar
                '--- number
                Case "m"
                    strDtChar = "n"
                    Return strDtChar
                    '--- string-06
                Case "$"
                    strDtChar = Mid(strOperand, 2, 1)
                    '--- string-06
                Case "a", "r"
                    strDtChar = Mid(strOperand, 2, 1)
                Case "v"
                    Select Case Mid(strOperand, 2, 1)
                        '--- s|n|t|f|l -> string|number|true|false|null
                        Case "s"
                            strDtChar = "s"
                        Case "n"
                            strDtChar = "n"
                        Case "t", "f", "l"
                            strDtChar = "b"
                    End Select
                    '--- if
                Case "b"
                    '--- get the operands
                    intOpnNumberToCash = 1
                    intThenLevel = 0
                    strIfOpns = ""
                    ' The count starts at 1 for the opening "b" operand. Every other "b" operand
                    ' opens a level and every "br" closes one, so the loop ends on the matching
                    ' "br". If an expression has no matching "br", the index runs past the array
                    ' and raises an error.
                    While intOpnNumberToCash > 0
                        intOpnNumber = intOpnNumber + 1
                        '--- get the operand
                        strOperand = arrOperands(intOpnNumber)
                        '--- cash the operand
                        strIfOpns = strIfOpns & "~" & strOperand
                        '--- check if it's an "if" operand to increment the number of "if"s
                        Select Case Left(strOperand, 1)
                            Case "b"
                                If Left(strOperand, 2) = "br" Then
                                    '--- check if it's the end of the if
                                    intOpnNumberToCash = intOpnNumberToCash - 1
                                    '--- reset the "then"
                                    If intOpnNumberToCash = intThenLevel Then intThenLevel = 0
                                Else
                                    intOpnNumberToCash = intOpnNumberToCash + 1
                                End If
                            Case "f"
                                ' intThenLevel marks the depth just below the first "f" met at the
                                ' current level. It is cleared when the count drops back to that
                                ' depth, so only the first "then" of each branch is marked.
                                If intThenLevel = 0 Then
                                    '--- get then first then result
                                    intThenLevel = intOpnNumberToCash + 1
                                End If
                        End Select
                    End While
                    '--- get the result datatype
                    strIfOpns = Left(strIfOpns, Len(strIfOpns) - 3) ' removing the last 3 characters
                    ' The cached operands start with "~", so the recursive call reads them from
                    ' index 1 just like the outer expression. Element 0 before the first "~" is
                    ' always skipped.
                    strDtChar = GetExpressResultDtChar(strIfOpns)
                    '--- x
                Case "x"
                    ' Jumps over every operand up to the one starting with "xr", so nothing inside
                    ' the "x" block is typed.
                    intOpnNumber = intOpnNumber + 1
                    '--- check if it's the end of the if
                    While Left(arrOperands(intOpnNumber), 2) <> "xr"
                        intOpnNumber = intOpnNumber + 1
                    End While
                    '--- s
                Case "s"

                Case "j"
                    strDtChar = "s"
                    Return strDtChar
                Case "f"
                    Dim blnFromCurUser As Boolean
                    Dim strFuncCallName As String
                    '---
                    strFuncCallName = Mid(strOperand, 3)
                    ' For fnCurrentUser the return type is the letter of the last "a" or "r"
                    ' operand among its arguments, not the function definition. Its arguments are
                    ' not cached.
                    blnFromCurUser = (strFuncCallName = "fnCurrentUser")
                    intOpnNumberToCash = 1
                    intThenLevel = 1
                    strIfOpns = "~" & strOperand & "~bl"
                    ' Skips the function operand and the "bl" after it. The count starting at 1
                    ' stands for that opening "bl", so the loop stops at its matching "br".
                    intOpnNumber = intOpnNumber + 2
                    '--- get the operands
                    While intOpnNumberToCash > 0
                        strOperand = arrOperands(intOpnNumber)
                        '--- cash the operand
                        If Not blnFromCurUser Then
                            strIfOpns = strIfOpns & "~" & strOperand
                        End If
                        If Left(strOperand, 2) = "br" Then
                            intOpnNumberToCash = intOpnNumberToCash - 1
                        ElseIf Left(strOperand, 2) = "bl" Then
                            intOpnNumberToCash = intOpnNumberToCash + 1
                        ElseIf blnFromCurUser Then '--- Only the return type is needed
                            Select Case Left(strOperand, 1)
                                Case "a", "r"
                                    strDtChar = Mid(strOperand, 2, 1)
                            End Select
                        End If
                        intOpnNumber = intOpnNumber + 1
                    End While
                    ' Steps back onto the closing "br", because Next advances the index again.
                    intOpnNumber = intOpnNumber - 1
                    If Not blnFromCurUser Then
                        '--- get the datatype
                        strDtChar = Left(rpU.GetAttribute(rpData.FnGetFunctionDefElem(strFuncCallName), "return-type"), 1)
                    End If
                Case Else

            End Select
            '--- Get the last operand
            strLastOperand = arrOperands(intOpnNumber)
        Next
        '--- The return type by default is Character
        If strDtChar = "" Then strDtChar = "s"
        Return strDtChar
    End Function

    Private Function InsertVarNd(ByRef strRcgVarExpress As String, ByRef blnByCompare As Boolean, Optional ByVal strType As String = "", Optional ByVal strOptionalAttr As String = "", Optional ByVal strByFunction As String = "") As String
        '''<summary> 
        '''This method defines a var iable and its value
        '''</summary>
        '''<param name="strRcgVarExpress" type="string" paramType="in">
        '''Reference to the "rcg" variable expression
        '''</param>
        '''<return>
        '''Returns a string with name of the variable
        '''</return>

        Dim strVarExpress As String
        ' Double quotes are mapped to ´ on both sides of the lookup, because the XPath literal is
        ' itself delimited by double quotes. The same expression with the same attribute suffix
        ' therefore reuses one variable and one placeholder.
        Dim objVarNd As IXMLDOMElement

        '--- Translate the "rcg" expression to "JScript" expression
        strVarExpress = rpU.TranslateExprToJS(strRcgVarExpress, "filter", "")
        '--- Check if the rcg expression exists
        objVarNd = mobjAssistSelElm.selectSingleNode("./variable[translate(@rcg-express, '""', '´')=""" & strRcgVarExpress.Replace("""", "´") & IIf(strOptionalAttr <> "", "/@" & strOptionalAttr, "") & """]")
        '--- If the variable doesn't exists
        If objVarNd Is Nothing Then
            '--- Creating the new variable node
            objVarNd = mobjAssistSelElm.appendChild(mobjAssistSelElm.ownerDocument.createElement("variable"))
            ' The counter only advances when a node is created. It is Int16, so going past 32767
            ' variables overflows.
            objVarNd.setAttribute("name", "var" & CStr(mintVarNumber))
            ' The stored key includes the "/@attr" suffix so it matches the lookup key.
            objVarNd.setAttribute("rcg-express", strRcgVarExpress & IIf(strOptionalAttr <> "", "/@" & strOptionalAttr, ""))
            objVarNd.setAttribute("express", strVarExpress)
            objVarNd.setAttribute("by-compare", IIf(blnByCompare, "true", "false"))
            '--- Check if by function
            If strByFunction <> "" Then objVarNd.setAttribute("by-function", strByFunction)
            '--- Check if datatype was given
            If strType = "" Then
                strType = GetExpressResultDtChar(strRcgVarExpress)
            End If
            ' Short letters and long names map to the same dtw. For example "n" and "curr" both
            ' give "numb". "s" and any unknown type fall to "varc".
            Select Case strType
                Case "nkey"
                    objVarNd.setAttribute("dtw", "nkey")
                Case "n", "numb", "curr"
                    objVarNd.setAttribute("dtw", "numb")
                Case "d", "date"
                    objVarNd.setAttribute("dtw", "date")
                Case "t", "time"
                    objVarNd.setAttribute("dtw", "time")
                Case "c", "date-time"
                    objVarNd.setAttribute("dtw", "dttm")
                Case "b", "bool"
                    objVarNd.setAttribute("dtw", "bool")
                Case Else
                    objVarNd.setAttribute("dtw", "varc")
            End Select
            '--- Add the variable place holder
            InsertVarNd = "##var" & CStr(mintVarNumber) & "##"
            '--- Increasing the variable number
            mintVarNumber = mintVarNumber + 1
        Else
            '--- Return the var holder
            InsertVarNd = "##" & objVarNd.getAttribute("name") & "##"
        End If
    End Function

    Private Function ParseItem(ByRef strItem As String, Optional ByRef blnFrgnPath As Boolean = False, Optional ByRef strDescAlias As String = "", Optional ByRef strUserItem As String = "", Optional ByVal strJoinVarNm As String = "", Optional ByVal blnBoundedItem As Boolean = False) As String
        '''<summary> 
        '''This method parses the PDF of the format "/dp/s_112233445566/s_112233445566" for simple queries
        '''</summary>
        '''<param name="strItem" type="string" paramType="in">
        '''Reference to the itme ID
        '''</param>
        '''<param name="blnFrgnPath" type="boolean" paramType="in" variableType="optional" defaultValue="false">
        '''Optional parameter set to true if the parse is for a foreign table
        '''</param>
        '''<param name="strDescAlias" type="string" paramType="in" variableType="optional" defaultValue="">
        '''This parameter is used to pass a description alias if the table for the leftest table is from there or an empty value for indicating that is a foreing table
        '''</param>
        '''<param name="strUserItem" type="string" paramType="in" variableType="optional" defaultValue="False">
        '''For those path that represent a user item it's set the pdm of the same
        '''</param>


        Const KintPRFX As Integer = 10
        Dim objFlArrNd As IXMLDOMElement, objToArrNd As IXMLDOMElement
        Dim objItmNd As IXMLDOMElement
        Dim blnAdd As Boolean
        Dim strFrmJoin As String
        Dim strToJoin As String
        Dim intPos As Int16
        Dim strToJnArrNm As String, strFlJnArrNm As String
        Dim strToArrId As String
        Dim strFullStxt As String
        Dim strTable As String
        Dim strLefJoin As String
        Dim strJoinName As String
        Dim strAuxToItem As String
        Dim varLogTabStrng As Object

        blnAdd = (strUserItem <> "")
        strTable = ""
        '--- Init
        On Error GoTo ErrHand
        ' Once set, the flag stays set for the instance and turns off the main-table check below.
        If blnFrgnPath Then mblnWasFrgnPrs = True
        '--- Check if the path have a description alias
        If Left(strItem, 1) = "{" Then
            '--- Getting the description alias
            strFullStxt = Mid(strItem, 2, InStr(1, strItem, "}", CompareMethod.Text) - 2)
            ' Syntax is "{alias:key}path". A missing "}" or ":" raises an error here, which
            ' ErrHand turns into an error path.
            strDescAlias = Split(strFullStxt, ":")(0)
            strToJoin = Split(strFullStxt, ":")(1)
            '--- Getting the to table
            strAuxToItem = rpU.GetAttribute(mobjSrcDocDefElm, "pdk-dad-path")
            strFrmJoin = ""
            ParseFrgnKey(strToJoin, "/dp" & strAuxToItem, strFrmJoin, strDescAlias)
            strFullStxt = Mid(strItem, InStr(1, strItem, "}", CompareMethod.Text) + 1)
            ' strDescAlias is ByRef, so the alias parsed here also reaches the caller.
            Return ParseItem(strFullStxt, False, strDescAlias, "", "", False)
        End If
        '--- Check if it a dp path
        If Left(strItem, 4) <> "/dp/" Then Return strItem


        '*** Getting the array nodes ***'

        strToJnArrNm = Mid(strItem, 5)
        ' The path ends in "/" plus a 9-character field ID. For "000123/000456/e00000123"
        ' after "/dp/" (length 23), intPos is 13, the field ID is chars 15 to 23, and the array
        ' part is the first 13 chars.
        intPos = Len(strToJnArrNm) - KintPRFX
        If intPos < 0 OrElse (Mid(strToJnArrNm, intPos + 1, 1) <> "/") Then
            Err.Raise(1, "", rpLang("CblvCrpSelectNode", 1, 3, 1, False, "", False))
        End If
        objItmNd = GetFieldFromID(Mid(strToJnArrNm, intPos + 2, KintPRFX), blnFrgnPath)
        If objItmNd Is Nothing Then
            Err.Raise(2, "", rpLang("CblvCrpSelectNode", 1, 4, 1, False, "", False))
        End If
        strToJnArrNm = Mid(strToJnArrNm, 1, intPos)
        ' The role prefix gives the same array path a different alias per role (foreign, user,
        ' join variable, description, bounded, plain), so the joins of different roles do not
        ' share an alias.
        If blnFrgnPath Then
            strToJnArrNm = "F" & strToJnArrNm
        ElseIf blnAdd Then
            strToJnArrNm = "U" & strToJnArrNm
        ElseIf strJoinVarNm <> "" Then
            strToJnArrNm = "O" & strToJnArrNm
        ElseIf strDescAlias <> "" Then
            strToJnArrNm = "D" & strToJnArrNm
        ElseIf blnBoundedItem Then
            strToJnArrNm = "B" & strToJnArrNm
        Else
            strToJnArrNm = "T" & strToJnArrNm
        End If
        '--- Replace each "/" by an "_"
        strToJnArrNm = Replace(strToJnArrNm, "/", "_")
        ' The alias is one prefix char followed by 6-char array IDs joined by "_". For example
        ' "T000123_000456" gives first ID "000123", and each later step is 7 chars.
        intPos = 1
        objToArrNd = GetArrayFromID(Mid(strToJnArrNm, intPos + 1, 6), blnFrgnPath)
        If objToArrNd Is Nothing Then
            Err.Raise(3, "", rpLang("CblvCrpSelectNode", 1, 5, 1, False, "", False))
        End If
        If strDescAlias <> "" Then
            strToJnArrNm = "D" & strDescAlias & Mid(strToJnArrNm, 8)
        End If
        '--- Getting the "from" join name
        intPos = intPos + 6
        strFlJnArrNm = Mid(strToJnArrNm, 1, intPos)


        '-- Getting the join --

        If strJoinVarNm <> "" Then
            '--- While generating a join for "##fromkey##" don't consider it an join
            strJoinName = ""
        Else
            '--- If the strDescAlias is empty and the path is a foreign path or the strDescAlias is empy then it's a table on the dynamic array
            If strDescAlias = "" Or blnFrgnPath = False Then
                '--- Create the "left join" couse
                strTable = mstrInsBefTabNm & objToArrNd.getAttribute("table") & mstrInsAftTabNm
            Else
                Dim objTmp As IXMLDOMElement
                objTmp = GetArrayFromID(strDescAlias, False)
                If objTmp Is Nothing Then
                    Err.Raise(3, "", rpLang("CblvCrpSelectNode", 1, 6, 1, False, "", False))
                End If
                strTable = mstrInsBefTabNm & objTmp.getAttribute("table") & mstrInsAftTabNm
            End If
        End If
        ' "table as alias" is the identity of the main table. The first plain path fixes it, and
        ' later plain paths must resolve to the same text or error 4 is raised. With a join
        ' variable strTable is empty, so this check is skipped.
        strJoinName = strTable & " as " & strFlJnArrNm

        '--- If the path have a user item
        If mstrMainTable = "" And strUserItem = "" And blnBoundedItem = False And strTable <> "" Then
            '--- The main table is the "to-array" table
            mstrMainTable = strJoinName
        ElseIf strTable <> "" Then
            '--- Checking if the main table is not the same as the join name
            If (mstrMainTable <> strJoinName) And mblnWasFrgnPrs = False And strUserItem = "" And blnBoundedItem = False Then
                Err.Raise(4, "", rpLang("CblvCrpSelectNode", 1, 7, 1, False, "", False))
            End If
        End If

        '--- If the path have an user item
        If strUserItem <> "" Then
            '--- Sets the "left join" couse
            rpU.AddStringToArray(mstrUsrJns, "LEFT JOIN " & strTable & " as " & strFlJnArrNm & " ON " & strFlJnArrNm & ".pdk = " & strUserItem, True, False, False)
        ElseIf blnBoundedItem Then
            '--- Sets the "left join" couse
            rpU.AddStringToArray(mstrUsrJns, "LEFT JOIN " & strTable & " as " & strFlJnArrNm & " ON " & strFlJnArrNm & ".pdk = ##kdkey##", True, False, False)
        End If

        ' Each remaining step adds one LEFT JOIN from the previous alias to the next array. The
        ' loop stops when fewer than 6 chars follow intPos.
        Do Until intPos > Len(strToJnArrNm) - 6
            intPos = intPos + 1
            ' Error numbers 1 to 7 name the failing step. They are shown in the description built
            ' at ErrHand.
            If Mid(strToJnArrNm, intPos, 1) <> "_" Then
                Err.Raise(5, "", "")
            End If
            '---
            objFlArrNd = GetBasicArray(objToArrNd)
            strLefJoin = strFlJnArrNm
            strToArrId = Mid(strToJnArrNm, intPos + 1, 6)
            objToArrNd = GetArrayFromID(strToArrId, blnFrgnPath)
            If objToArrNd Is Nothing Then
                Err.Raise(6, "", "")
            End If
            '--- Getting the "from" join name
            intPos = intPos + 6
            strFlJnArrNm = Mid(strToJnArrNm, 1, intPos)

            '--- Create the "left join" couse
            strTable = mstrInsBefTabNm & objToArrNd.getAttribute("table") & mstrInsAftTabNm
            ' With a join variable, the first non-basic array joins on pdk to the variable. The
            ' variable is then cleared, so deeper arrays use the normal keys.
            strJoinName = "LEFT JOIN " & strTable & " as " & strFlJnArrNm & " ON "
            '--- Check if the "from" element is the "join-key" from a master table
            If strJoinVarNm <> "" Then
                '--- Check if there is not a join and the "join-key" is for a basic array
                If (objToArrNd.getAttribute("basic") = "True") Then
                    '--- Avoiding generating a "join" for a basic array
                    strJoinName = ""
                Else
                    '--- Gtting the join name pdk of the array record equal to the value of the variable
                    strJoinName = strJoinName & strFlJnArrNm & ".pdk = " & strJoinVarNm
                    '--- Reset the join var name for not taking in account when a dependent array
                    strJoinVarNm = ""
                End If
            ElseIf (strToArrId = "000001") Then
                '--- if it's the "xc_auth" array for basic arrays
                strJoinName = strJoinName & strFlJnArrNm & ".pdk = " & strLefJoin & ".xc_auth and " & strFlJnArrNm & ".pdk > 0"
            ElseIf (strToArrId = "000002") Then
                '--- if it's the "xc_initr" array for basic arrays
                strJoinName = strJoinName & strFlJnArrNm & ".pdk = " & strLefJoin & ".xc_initr and " & strFlJnArrNm & ".pdk > 0"
            Else
                If objToArrNd.getAttribute("basic") = "True" Then
                    ' When applied to RT_ tables, basic-array joins also drop rows with
                    ' __deleted__ = 1.
                    varLogTabStrng = IIf(mblnApplyToRT_, " AND NOT " & strFlJnArrNm & ".__deleted__ = 1", "")
                    ' Distance "1" joins tdk to the previous pdk. Any other distance joins tak to
                    ' the previous psk.
                    If objToArrNd.getAttribute("distance") = "1" Then
                        strJoinName = strJoinName & strFlJnArrNm & ".tdk = " & strLefJoin & ".pdk" & varLogTabStrng
                    Else
                        strJoinName = strJoinName & strFlJnArrNm & ".tak = " & strLefJoin & ".psk" & varLogTabStrng
                    End If
                Else
                    '--- if the "to" array is the foreign table, then the join name is made with the "to" table pdk and the "to" array join-key (else the "from" array's)
                    If objToArrNd.getAttribute("foreign-main") = "True" Then
                        ' A foreign-main array joins on its pdk, other arrays on psk. Both match
                        ' the column named by the joined array's join-key (where the DAD writes it),
                        ' else by the previous array's.
                        strJoinName = strJoinName & strFlJnArrNm & ".pdk = " & strLefJoin & ("." + IIf(IsDBNull(objToArrNd.getAttribute("join-key")), objFlArrNd.getAttribute("join-key"), objToArrNd.getAttribute("join-key")))
                    Else
                        strJoinName = strJoinName & strFlJnArrNm & ".psk = " & strLefJoin & ("." + IIf(IsDBNull(objToArrNd.getAttribute("join-key")), objFlArrNd.getAttribute("join-key"), objToArrNd.getAttribute("join-key")))
                    End If
                End If
            End If
            ' Joins for user items go to mstrUsrJns, all others to mstrJoins.
            If strUserItem <> "" Then
                rpU.AddStringToArray(mstrUsrJns, strJoinName, True, False, False)
            Else
                rpU.AddStringToArray(mstrJoins, strJoinName, True, False, False)
            End If
        Loop

        On Error GoTo ErrHand
        ' After the loop intPos must be at the last char. A trailing fragment shorter than a full
        ' step is rejected here.
        If intPos <> Len(strToJnArrNm) Then
            Err.Raise(7, "", "")
        End If
        On Error GoTo 0

        '--- Getting the item name
        ParseItem = strFlJnArrNm & "." & objItmNd.getAttribute("name")

        If strUserItem <> "" Then
            rpU.AddStringToArray(mstrUsrAls, strFlJnArrNm, True, False, False)
        End If

        Exit Function

ErrHand:

        With mobjError
            .ClassName = "CblvCrpSelectNode"
            .Description = rpLang("CblvCrpSelectNode", 1, 8, 1, False, "", False) & strItem & rpLang("CblvCrpSelectNode", 1, 8, 2, False, "", False) & Err.Description & " (" & Err.Number & ")." & vbNewLine & rpLang("CblvCrpSelectNode", 1, 8, 3, False, "", False) & vbNewLine & rXdU.GetSegmentWayInXDS(mobjSelNdElm)
            ' The number is always 441. The inner error number is kept only inside the description
            ' text.
            .Number = 441
            .ProcedureName = "ParseItem"
        End With
        ' Errors are not raised to the caller. The result is the item prefixed with
        ' "[ERROR-PATH:]", and mobjError holds the details.
        Return "[ERROR-PATH:]" & strItem

    End Function
  
End Class
