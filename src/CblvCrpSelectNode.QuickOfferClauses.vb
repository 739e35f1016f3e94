' Builds SQL column and WHERE fragments for a quick-object selection node. AddQkoInfoCol reads the
' "add-list" word from mstrQkoAttr, resolves each referenced element, and appends an optional
' ordering column plus one concatenated 'info' column to mstrColumns. GetQkoWhere appends
' conditions to mstrConds based on flags in mstrQkoAttr, passing filter expressions through
' GetWhereFrom, which translates them with TranslateFilterToWhere. Option Compare Text makes every
' string comparison here case-insensitive, including the "yes" checks and type matches.
Option Compare Text
Option Strict Off
Option Explicit On


Imports MSXML2

Partial Friend Class CblvCrpSelectNode



   ' generic variables for data

   ' fixing arguments for added where condition


   ''' Purpose  : Add special columns for quick objects definitions 
   '''            in case (reg-obj type = qko and option use-qop-info is used for this qko
   Private Function AddQkoInfoCol(Optional ByRef strIntfDocNm As String = "") As Boolean
      
      Dim blnSortByVal As Boolean

      Dim objSrcElm As IXMLDOMElement
      
      Dim strQkoInfoList() As String
      Dim strQkoInfoTypes() As String
      
      ' When sort-by begins with "add-value", the first resolved add-list expression is also
      ' emitted as the 'infoOrd' column.
      blnSortByVal = rpU.StartsWith(rpU.GetWordValue(mstrQkoAttr, "sort-by", False), "add-value")

      ' ReDim to -1 gives empty arrays, so UBound is -1 until AddStringToArray grows them. Both
      ' arrays are appended together, which keeps their indexes aligned.
      ReDim strQkoInfoList(-1)
      ReDim strQkoInfoTypes(-1)
      
      Dim strSpecListWrk As String = rpU.GetWordValue(mstrQkoAttr, "add-list", False)

      ' An empty add-list adds no columns but still reports success.
      If strSpecListWrk = "" Then Return True

      Dim arrTst() As String
      arrTst = Split(strSpecListWrk, ",")

      Dim iCnt As Short

      Dim blnHasAnyQko As Boolean

      For iCnt = 0 To UBound(arrTst)

         ' Each comma-separated reference becomes a path relative to mobjQkoElm. For a quick
         ' object that is not its own, the element is replaced by GetSourceElem's result for
         ' strIntfDocNm. References that resolve to nothing are skipped silently.
         objSrcElm = mobjQkoElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(arrTst(iCnt), False, False))
         If Not mblnQkoOwn Then objSrcElm = GetSourceElem(objSrcElm, strIntfDocNm)

         If Not (objSrcElm Is Nothing) Then

            ' The column expression comes from ParseItem on "/dp" plus the element's dad-path, and
            ' its type comes from d-type.
            rpU.AddStringToArray(strQkoInfoList, ParseItem("/dp" &
                                         rpU.GetAttribute(objSrcElm, "dad-path"), False, "", "", "", False), False, False, False)

            rpU.AddStringToArray(strQkoInfoTypes, rpU.GetAttribute(objSrcElm, "d-type"), False, False, False)

            blnHasAnyQko = True
         End If

      Next

      If Not blnHasAnyQko Then
         'nothing to add
         Return True
      End If

      If UBound(strQkoInfoList) < 0 And blnSortByVal Then
         blnSortByVal = False
      End If

      If blnSortByVal Then rpU.AddStringToArray(mstrColumns, strQkoInfoList(0) & " as 'infoOrd'", False, False, False)

      For iCnt = 0 To UBound(strQkoInfoList)

         ' transform values of add-list before generating
         Select Case Left(strQkoInfoTypes(iCnt), 4)
            ' The first four characters of d-type choose how the value becomes varchar. Styles
            ' 104, 108 and 113 apply to date, time and date-time, numeric kinds are cast, booleans
            ' become 'ano' or 'ne', and any other type is left as is.
            Case "date"
               strQkoInfoList(iCnt) = "CONVERT(varchar, " & strQkoInfoList(iCnt) & ", 104)"
            Case "time"
               strQkoInfoList(iCnt) = "CONVERT(varchar, " & strQkoInfoList(iCnt) & ", 108)"
            Case "dttm"
               strQkoInfoList(iCnt) = "CONVERT(varchar, " & strQkoInfoList(iCnt) & ", 113)"
            Case "numb", "curr", "nkey"
               strQkoInfoList(iCnt) = "CAST(" & strQkoInfoList(iCnt) & " as varchar)"
            Case "bool"
               strQkoInfoList(iCnt) = "CASE WHEN " & strQkoInfoList(iCnt) & " = 1 THEN 'ano' ELSE 'ne' END"
            Case Else
               ' nothing needed
         End Select
      Next

      rpU.AddStringToArray(mstrColumns, CStr(IIf(mblnCntQko, "MAX", "")) & "(COALESCE('" & ChrW(&HAD) & "~' + " & Join(strQkoInfoList, ",'') + COALESCE('~' + ") & ",'')) as 'info'", False, False, False)

      Return True

   End Function

   Private Function GetQkoWhere(Optional ByVal strIntfDocNm As String = "", Optional ByRef blnQkoSpecAdd As Boolean = False) As Boolean
      

      ' In the special-add case every filter is translated without an interface document name, and
      ' the foreign key must also be NULL.
      If blnQkoSpecAdd Then strIntfDocNm = ""

      If rpU.GetWordValue(mstrQkoAttr, "bin-restrict", False) = "yes" Then
         ' Each restriction is a filter expression in the ~-token syntax. If its translation
         ' fails, the function returns False, and any conditions already added stay in mstrConds.
         If Not GetWhereFrom("~in~ab/x_common/deleted~ce~vf", strIntfDocNm:=strIntfDocNm) Then Exit Function
      End If

      If rpU.GetWordValue(mstrQkoAttr, "archive-restrict", False) = "yes" Then
         If Not GetWhereFrom("~in~ab/x_common/archival~ce~vf", strIntfDocNm:=strIntfDocNm) Then Exit Function
      End If

      ' This restriction applies unless it is explicitly "no", so it also applies when the word is
      ' absent. Its value is spliced into the expression.
      If rpU.GetWordValue(mstrQkoAttr, "pdk-restrict", False) <> "no" Then
         If Not GetWhereFrom("~fnsourceDKey~bl~br~ca~bl~fnmaxSourceDKey~bl~br~mm~vn" &
                             rpU.GetWordValue(mstrQkoAttr, "pdk-restrict", False) & "~br",
                             strIntfDocNm:=strIntfDocNm) Then Exit Function
      End If

      If rpU.GetWordValue(mstrQkoAttr, "author-restrict", False) = "yes" Then
         If Not GetWhereFrom("~in~ab/x_common/author~ce~fnuserId~bl~br",
                             strIntfDocNm:=strIntfDocNm) Then Exit Function
      End If

      If rpU.GetWordValue(mstrQkoAttr, "initiator-restrict", False) = "yes" Then
         If Not GetWhereFrom("~in~ab/x_common/initiator~ce~fnuserId~bl~br",
                             strIntfDocNm:=strIntfDocNm) Then Exit Function
      End If

      If blnQkoSpecAdd Then

         rpU.AddStringToArray(mstrConds, mstrQkoFKey & " IS NULL", False, False, False)

      End If

      ' add where condition of quick object fields
      If Not mblnQkoOwn Then
         ' "foreign" and "all" use source-filter-intf when an interface document name is present
         ' and source-filter otherwise. "selected" requires the foreign key to be set.
         Select Case rpU.GetWordValue(mstrQkoAttr, "source", False)
            Case "foreign", "all"   ' object will be unconditioned for caller can decide (strIntfDocNm = GetSourceIntf)
               If strIntfDocNm <> "" Then
                  If Not GetWhereFrom(rpU.GetAttribute(mobjSelNdElm, "source-filter-intf"), strIntfDocNm:=strIntfDocNm) Then Exit Function
               Else
                  If Not GetWhereFrom(rpU.GetAttribute(mobjSelNdElm, "source-filter"), strIntfDocNm:=strIntfDocNm) Then Exit Function
               End If
            Case "selected"
               rpU.AddStringToArray(mstrConds, mstrQkoFKey & " IS NOT NULL", False, False, False)
            Case Else
               ' $nothing$
         End Select
      End If
      
      Dim strWhereIn As String

      ' Every mode matches the field starting with the #2chars# token. "words" also matches it
      ' after a space, and "fulltext" matches it anywhere. mstrCollate follows each comparison,
      ' and the alternatives are bracketed into one condition.
      strWhereIn = mstrQkoFld & " like '#2chars#%'" & mstrCollate

      If rpU.GetWordValue(mstrQkoAttr, "test", False) = "words" Then
         strWhereIn = strWhereIn & " OR " & mstrQkoFld & " like '% #2chars#%'" & mstrCollate
      ElseIf rpU.GetWordValue(mstrQkoAttr, "test", False) = "fulltext" Then
         strWhereIn = strWhereIn & " OR " & mstrQkoFld & " like '%#2chars#%'" & mstrCollate
      End If

      ' add outer brackets
      rpU.AddStringToArray(mstrConds, "(" & strWhereIn & ")", False, False, False)

      Return True

   End Function


   ''' Purpose  : Add translated filter expression to where conditions
   ''' Inputs   : in case of foreign arg qko - strIntfDocNm -> GetSourceIntf
   Private Function GetWhereFrom(ByVal strRcgExpress As String, Optional ByRef blnOwnAsForeign As Boolean = False, Optional ByRef strIntfDocNm As String = "") As Boolean
      ' A blank expression means there is nothing to add, which counts as success.
      If Trim(strRcgExpress) = "" Then Return True
      
      

      strRcgExpress = TranslateFilterToWhere(strRcgExpress, blnOwnAsForeign, False, strIntfDocNm, False)
     
      ' An empty translation signals failure, so the function returns False and appends nothing.
      If strRcgExpress = "" Then Exit Function  ' error case
      
      rpU.AddStringToArray(mstrConds, strRcgExpress, False, False, False)
      
      Return True

   End Function

   

End Class
