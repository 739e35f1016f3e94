' Builds SQL SELECT strings for a select node by first resetting the shared member arrays for
' columns, conditions, joins, user joins and user aliases, then letting helper methods append to
' them, and finally joining them into one statement. PrepareSQLSelectStr picks one mode from the
' mblnForLexic, mblnForQkOff and mblnForPseud flags and also fills the DISTINCT, TOP and ordering
' settings in qryProps. PrepareSQLSelectStrBy builds the statement from an explicit column list
' and a filter expression instead. OptimalizeUserJoins adds ON clauses to the collected user
' joins.
Option Compare Text
Option Strict Off
Option Explicit On

Imports sellaVan.CblvCrpSelectNode
Imports MSXML2
Partial Friend Class CblvCrpSelectNode
	
	' --- FIELDS ---
	
	' --- METHODS ---
	
  Private Function PrepareSQLSelectStr(ByRef qryProps As CblvCrpSelectNode.queryProps, _
                                       Optional ByRef strIntfDocNm As String = "", _
                                       Optional ByRef blnQkoSpecAdd As Boolean = False) As String

    Dim strSQLSelect As String
    Dim objPseudNL As MSXML2.IXMLDOMNodeList, objWChNdNL As MSXML2.IXMLDOMNodeList
    Dim objXpsNd As MSXML2.IXMLDOMElement
    Dim colColumns(-1) As String
    Dim iii As Short, strPsdBoundNdSNum As String
    Dim strPsdSelVal As String = ""
    Dim blnPsdIsBound As Boolean = False
    Dim blnSortByAddVal As Boolean
    strSQLSelect = ""

    ' These are reloaded on every call because PrepareSQLSelectStrBy can replace them while it
    ' runs.
    mstrInsBefTabNm = RpTransfer.rpSettings.AppSettings.CreatingDADInsBefTabName
    mstrInsAftTabNm = RpTransfer.rpSettings.AppSettings.CreatingDADInsAftTabName
    ' Each array gets its own empty clone, so an append to one array cannot affect another, and
    ' Join returns "" for any array nothing was added to.
    mstrUsrJns = CType(colColumns.Clone(), String())
    mstrUsrAls = CType(colColumns.Clone(), String())
    ' mblnQkoOwn is only set here and never cleared, so it stays True after any call with
    ' blnQkoSpecAdd.
    If blnQkoSpecAdd Then mblnQkoOwn = True
    mobjDAD.DOM = RpTransfer.rpCreatingPgs.DAD
    mstrColumns = CType(colColumns.Clone(), String())
    mstrConds = CType(colColumns.Clone(), String())
    mstrJoins = CType(colColumns.Clone(), String())
    mblnWasFrgnPrs = False
    mblnApplyToRT_ = False
    mstrMainTable = ""

    ' With an interface document name, the source document switches to it and an XPath predicate
    ' is built, for example "X" gives "[@name='X']".
    If strIntfDocNm <> "" Then
      mstrSrcDocNm = strIntfDocNm
      mstrDADWayDocPart = "[@name='" & mstrSrcDocNm & "']"
      mobjSrcDocDefElm = RpTransfer.rXdU.GetDocElemByName(strIntfDocNm, mobjSelNdElm, False, "")
    End If

    ' These are the defaults, DISTINCT and TOP 1000, which the branches below can override.
    qryProps.bDistinct = True

    qryProps.nTop = 1000

    ' Only one branch runs, checked in the order mblnForLexic, mblnForQkOff, mblnForPseud, then
    ' the default. If a helper fails, control jumps to L_exit, which returns "" because the
    ' statement is only assembled afterwards.
    If mblnForLexic Then
      If Not GetLexColumns() Then GoTo L_exit
      If Not GetWhereFrom(RpTransfer.rpU.GetWordValue(mstrLexAttr, "filter", False), False, "") Then GoTo L_exit

    ElseIf mblnForQkOff Then
      If Not GetQkoColumns(strIntfDocNm, blnQkoSpecAdd) Then GoTo L_exit

      If Not GetQkoWhere(strIntfDocNm, blnQkoSpecAdd) Then GoTo L_exit
      ' A counting query cannot use DISTINCT; it is grouped further down instead.
      If mblnCntQko Then qryProps.bDistinct = False
      qryProps.nTop = RpTransfer.rpU.ConvertToInt(RpTransfer.rpU.GetWordValue(mstrQkoAttr, "top-restrict", False))
      ' A top-restrict value above 1000 is cut to 500, not 1000, so 1200 becomes 500 and 800 stays
      ' 800. A value of zero or less falls back to 30 with an interface document or a special add,
      ' and to 50 otherwise.
      If qryProps.nTop > 0 Then
        If qryProps.nTop > 1000 Then qryProps.nTop = 500
      ElseIf blnQkoSpecAdd Or strIntfDocNm <> "" Then
        qryProps.nTop = 30
      Else
        qryProps.nTop = 50
      End If

    ElseIf mblnForPseud Then
      ' This selects area or element nodes in the same pseudo subarea whose select-node is both,
      ' select or specify and whose xpsource-way is non-empty.
      objPseudNL = mobjSelNdElm.selectNodes("descendant-or-self::*[@pseudo-subarea-no = '" & mstrSelectNum & "'" &
                                            " and (name()='area' or name()='element')" &
                                            " and @select-node[" & "." & "='both' or " & "." & "='select' or " & "." & "='specify']" &
                                            " and @xpsource-way[" & "." & "!='']]")
      ' Each node's xpsource-way is resolved relative to mobjSelNdElm, and the target ids build a
      ' semicolon list. "select" adds f plus the id, "specify" adds k plus the id, and "both" adds
      ' both, so "both" with id 7 followed by "select" with id 9 gives "f7;k7;f9".
      For iii = 0 To CType(objPseudNL.length - 1, Short)
        Dim strSelectNodeVal As String = RpTransfer.rpU.GetAttribute(CType(objPseudNL(iii), MSXML2.IXMLDOMElement), "select-node")
        objXpsNd = CType(mobjSelNdElm.selectSingleNode(RpTransfer.rpU.GetAttribute(CType(objPseudNL(iii), MSXML2.IXMLDOMElement), "xpsource-way")), MSXML2.IXMLDOMElement)
        If strSelectNodeVal <> "" And Not objXpsNd Is Nothing Then
          If strSelectNodeVal = "both" Or strSelectNodeVal = "select" Then
            strPsdSelVal = strPsdSelVal & IIf(strPsdSelVal = "", "", ";") & "f" & RpTransfer.rpU.GetAttribute(objXpsNd, "id")
          End If
          If strSelectNodeVal = "both" Or strSelectNodeVal = "specify" Then
            strPsdSelVal = strPsdSelVal & IIf(strPsdSelVal = "", "", ";") & "k" & RpTransfer.rpU.GetAttribute(objXpsNd, "id")
          End If
        End If
      Next
      If Not GetSelNdColumns("", RpTransfer.rpU.GetAttribute(CType(mobjSelNdElm.selectSingleNode(mobjSelNdElm.getAttribute("xpsource-way")), MSXML2.IXMLDOMElement), "id"), strPsdSelVal) Then GoTo L_exit
      ' Under Option Compare Text this comparison ignores case, so "Bound:..." also counts as
      ' bound.
      blnPsdIsBound = RpTransfer.rpU.SubstrBefore(RpTransfer.rpU.GetAttribute(mobjSelNdElm, "pseudo-source"), ":") = "bound"


 If blnPsdIsBound Then
  ' A bound node always gets this fixed filter. Its own pseudo-select is added only when the
  ' parent's pseudo-subarea-no is non-empty and differs from mstrSelectNum.
  If Not GetWhereFrom("~in~an/@dkey~ce~vn##kdkey##", False, strIntfDocNm) Then GoTo L_exit

  strPsdBoundNdSNum = RpTransfer.rpU.GetAttribute(CType(mobjSelNdElm.parentNode, MSXML2.IXMLDOMElement), "pseudo-subarea-no")
  If strPsdBoundNdSNum <> mstrSelectNum And strPsdBoundNdSNum <> "" Then
   If Not GetWhereFrom(RpTransfer.rpU.GetAttribute(mobjSelNdElm, "pseudo-select"), False, strIntfDocNm) Then GoTo L_exit
  End If

 Else
  If Not GetWhereFrom(RpTransfer.rpU.GetAttribute(mobjSelNdElm, "pseudo-select"), False, strIntfDocNm) Then GoTo L_exit

  ' An unbound node also takes the pseudo-select of every ancestor area that has the same
  ' pseudo-area-no but a different subarea number.
  objWChNdNL = mobjSelNdElm.selectNodes("ancestor::area[@pseudo-select[" & "." & "!=''] and @pseudo-area-no=" & RpTransfer.rpU.GetAttribute(mobjSelNdElm, "pseudo-area-no") & " and @pseudo-subarea-no!=" & mstrSelectNum & "]")
  For iii = 0 To CType(objWChNdNL.length - 1, Short)
   If Not GetWhereFrom(RpTransfer.rpU.GetAttribute(CType(objWChNdNL(iii), MSXML2.IXMLDOMElement), "pseudo-select"), False, strIntfDocNm) Then GoTo L_exit
  Next
 End If

      qryProps.nTop = RpTransfer.rpU.ConvertToInt(RpTransfer.rpU.GetWordValue(mstrPsdAttr, "select-top", False))
      ' select-top is capped at 10000, and a value of zero or less gives 1000.
      If qryProps.nTop > 0 Then
        If qryProps.nTop > 10000 Then qryProps.nTop = 10000
      Else
        qryProps.nTop = 1000
      End If
    Else
      If Not GetSelNdColumns(strIntfDocNm, "", "") Then GoTo L_exit
      ' The filter attribute read depends on whether an interface document name was given.
      If strIntfDocNm <> "" Then
        If Not GetWhereFrom(RpTransfer.rpU.GetAttribute(mobjSelNdElm, "source-filter-intf"), False, strIntfDocNm) Then GoTo L_exit
      Else
        If Not GetWhereFrom(RpTransfer.rpU.GetAttribute(mobjSelNdElm, "source-filter"), False, strIntfDocNm) Then GoTo L_exit
      End If
    End If

    ' The x_common/deleted filter is added in every mode except mblnForQkOff and bound pseudo
    ' mode.
    If Not mblnForQkOff And Not blnPsdIsBound Then _
      If Not GetWhereFrom("~in~ab/x_common/deleted~ce~vf", False, strIntfDocNm) Then GoTo L_exit

    ' With columns a, b and conditions c1, c2 the result is "SELECT DISTINCT TOP 1000 a, b FROM t
    ' ... WHERE (c1) and (c2)". Empty join arrays leave only runs of spaces.
    strSQLSelect = "SELECT" & IIf(qryProps.bDistinct, " DISTINCT", "") & IIf(qryProps.nTop > 0, " TOP " & qryProps.nTop, "") &
      " " & Join(mstrColumns, ", ") & " FROM " & mstrMainTable & "  " &
      Join(mstrJoins, "  ") & "  " & Join(mstrUsrJns, "  ") & "     WHERE     (" &
      Join(mstrConds, ") and (") & ")"

    If mblnForQkOff Then
      ' A counting query groups by the same field it counts.
      If mblnCntQko Then
        qryProps.sGroupBy = mstrQkoFld
        strSQLSelect = strSQLSelect & " GROUP BY " & mstrQkoFld
      End If
      ' qryProps is passed ByRef and sOrderBy and bOrdDesc are not cleared, so values the caller
      ' passed in stay when no case sets them. For add-value-desc, bOrdDesc is set even when
      ' add-list is empty.
      Select Case RpTransfer.rpU.GetWordValue(mstrQkoAttr, "sort-by", False)
        Case "favorit"
          qryProps.sOrderBy = "cnt"
          qryProps.bOrdDesc = True
        Case "value"
          qryProps.sOrderBy = "field"
        Case "value-desc"
          ' This sorts by the field in descending order. ORDER BY is written only when sOrderBy is non-empty.
          qryProps.sOrderBy = "field"
          qryProps.bOrdDesc = True
        Case "add-value"
          If RpTransfer.rpU.GetWordValue(mstrQkoAttr, "add-list", False) <> "" Then qryProps.sOrderBy = "infoOrd"
        Case "add-value-desc"
          If RpTransfer.rpU.GetWordValue(mstrQkoAttr, "add-list", False) <> "" Then qryProps.sOrderBy = "infoOrd"
          qryProps.bOrdDesc = True
      End Select

      If qryProps.sOrderBy <> "" Then strSQLSelect = strSQLSelect & " ORDER BY " & qryProps.sOrderBy & IIf(qryProps.bOrdDesc, " DESC", "")
    End If
    blnSortByAddVal = RpTransfer.rpU.StartsWith(RpTransfer.rpU.GetWordValue(mstrQkoAttr, "sort-by", False), "add-value")
    L_exit:
    Return strSQLSelect
  End Function
	''' <summary>
	''' strColList holds "expression,alias" pairs separated by semicolons, so "a,Name;b,Code" adds
	''' ParseItem's translation of a aliased as 'Name', then of b aliased as 'Code'.
	''' </summary>
	Public Function PrepareSQLSelectStrBy(ByRef strOutlineDocName As String, ByRef strColList As String, ByRef strRcgCondExpress As String, ByRef objDadDOM As MSXML2.DOMDocument60, ByRef objSourceDocDefElement As MSXML2.IXMLDOMElement, Optional ByRef blnInsertDIST As Boolean = False, Optional ByRef blnApplyToRT_ As Boolean = False) As String
		Dim strSQLSelect As String
		Dim colColumns(-1) As String
		strSQLSelect = ""
		
		mstrUsrJns = colColumns.Clone()
		mstrUsrAls = colColumns.Clone()
		mobjSrcDocDefElm = objSourceDocDefElement
		mstrColumns = colColumns.Clone()
		mstrConds = colColumns.Clone()
		mstrJoins = colColumns.Clone()
		mblnApplyToRT_ = blnApplyToRT_
		mobjDAD.DOM = objDadDOM
		
		mblnWasFrgnPrs = False
		mstrMainTable = ""
    
  ' For blnApplyToRT_ the before-table name gets "rt_" appended and the after-table name is
  ' cleared. Both are restored from settings after the statement is built.
  If blnApplyToRT_ Then
   mstrInsBefTabNm = RpTransfer.rpSettings.AppSettings.CreatingDADInsBefTabName & "rt_"
   mstrInsAftTabNm = ""
  Else
   mstrInsBefTabNm = RpTransfer.rpSettings.AppSettings.CreatingDADInsBefTabName
   mstrInsAftTabNm = RpTransfer.rpSettings.AppSettings.CreatingDADInsAftTabName
  End If
    
		Dim arrStrColList() As String = Split(strColList, ";")
		
		Dim strCondsArr As String
		Dim iii As Short
		For iii = 0 To UBound(arrStrColList)
			RpTransfer.rpU.AddStringToArray(mstrColumns, ParseItem(Split(arrStrColList(iii), ",")(0), False, "", "", "", False) & " as '" & Split(arrStrColList(iii), ",")(1) & "'", False, False, False)
		Next 
		' A translation error or an empty result returns "", because the statement has not been
		' built yet.
		If strRcgCondExpress <> "" Then
			strCondsArr = TranslateFilterToWhere(strRcgCondExpress, True, False, "", False)
			If mobjError.Number Then GoTo L_exit
			If strCondsArr = "" Then GoTo L_exit
			RpTransfer.rpU.AddStringToArray(mstrConds, "(" & strCondsArr & ")", False, False, False)
		End If
		
		' Unlike PrepareSQLSelectStr, conditions are joined with AND without extra parentheses,
		' and WHERE is left out when there are none.
		strCondsArr = Join(mstrConds, " AND ")
    
		strSQLSelect = "SELECT " & IIf(blnInsertDIST, "DISTINCT ", "") & Join(mstrColumns, ", ") & " FROM " & mstrMainTable & "  " & Join(mstrJoins, "  ") & "  " & Join(mstrUsrJns, "  ") & IIf(strCondsArr = "", "", "     WHERE     " & strCondsArr)
    
  mstrInsBefTabNm = RpTransfer.rpSettings.AppSettings.CreatingDADInsBefTabName
  mstrInsAftTabNm = RpTransfer.rpSettings.AppSettings.CreatingDADInsAftTabName
    
L_exit:
		Return strSQLSelect
	End Function
	Private Function OptimalizeUserJoins(ByVal strWhere As String) As Boolean
		Dim arrStrUJoinsMod() As String
		Dim iii As Short
		Dim jjj As Short
		' Without a first user alias nothing changes. The function returns True on every path.
		If RpTransfer.rpU.GetArrItemText(mstrUsrAls, 0) = "" Then
			Return True
    Else
      strWhere = Replace(strWhere, "[userId]", "0")
			' With one alias and one join, strWhere becomes that join's ON clause. With several
			' aliases, only the first join gets an "IS NOT NULL" check on the first alias's pdk.
			If UBound(mstrUsrAls) = 0 Then
				If UBound(mstrUsrJns) = 0 Then
          mstrUsrJns(0) = mstrUsrJns(0) & " ON " & strWhere & " "
				Else
          arrStrUJoinsMod = CType(mstrUsrJns.Clone(), String())
          ' Several joins are rebuilt in reverse order. The last join gets strWhere, and each
          ' earlier one gets the ON clause of the join after it, so "J0 ON c0, J1 ON c1" becomes
          ' "J1 ON where, J0 ON c1".
          For jjj = UBound(mstrUsrJns) To 0 Step -1
            arrStrUJoinsMod(iii) = RpTransfer.rpU.SubstrBefore(mstrUsrJns(jjj), " ON ")
            If iii = 0 Then
              arrStrUJoinsMod(iii) = arrStrUJoinsMod(iii) & " ON " & strWhere & " "
            Else
              arrStrUJoinsMod(iii) = arrStrUJoinsMod(iii) & " ON " & RpTransfer.rpU.SubstrAfter(mstrUsrJns(jjj + 1), " ON ")
            End If
            iii = iii + 1
          Next
          mstrUsrJns = CType(arrStrUJoinsMod.Clone(), String())
				End If
			Else
        mstrUsrJns(0) = mstrUsrJns(0) & " ON " & mstrUsrAls(0) & ".pdk IS NOT NULL "
			End If
    End If
		Return True
	End Function

End Class
