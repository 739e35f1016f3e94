' Validates and normalizes two structured attributes of a segment XML element, dad-info and
' character, and returns the cleaned text. Each function reads its attribute through
' rpU.GetAttribute and returns an empty string when the attribute is blank. Otherwise it checks
' keys and values against fixed vocabularies and rewrites them in canonical lowercase form. On any
' invalid entry, control jumps to ErrLabel, which fills the shared mobjError with a localized
' rpLang message; the return value then still holds the trimmed raw attribute. Option Compare Text
' makes the string comparisons here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On


Partial Friend Class CblvCmpSpecFuns

' ============================================================================ Specific functions
#Region "Specific: dad-info"

  Public Function CreateStrDadInfo( _
                             ByRef objSegmentElem As MSXML2.IXMLDOMElement) _
                             As String
    Dim astrDadInfo() As String
    Dim lngDadInfo As Short
    Dim strDadInfo As String
    Dim strKeyDadInfo As String
    Dim strValDadInfo As String

    CreateStrDadInfo = Trim(rpU.GetAttribute(objSegmentElem, "dad-info"))
    If CreateStrDadInfo = "" Then Exit Function
    
      ' Each entry is "key:value". For example, " Mapp-To : a:b ;" becomes "mapp-to:a:b;". A
      ' whitespace-only entry is blanked rather than removed, so its separator survives the Join
      ' at the end.
      astrDadInfo = Split(CreateStrDadInfo, ";")
      For lngDadInfo = 0 To UBound(astrDadInfo)
         If Trim(astrDadInfo(lngDadInfo)) <> "" Then
           strKeyDadInfo = LCase(Trim(rpU.SubstrBefore(astrDadInfo(lngDadInfo), ":")))
           strValDadInfo = Trim(rpU.SubstrAfter(astrDadInfo(lngDadInfo), ":"))
           ' An entry with text but a missing key or value, such as "foreign-key-no:", is
           ' rejected. The message echoes the partial pair.
           If strKeyDadInfo = "" Or strValDadInfo = "" Then
             strDadInfo = rpLang("CblvCmpSpecFuns", 6, 1, 1) _
                                & strKeyDadInfo & ":" & strValDadInfo _
                                & "'."
             GoTo ErrLabel
           End If
           
            Select Case strKeyDadInfo
              Case "mapp-to", "input-post-process", "output-post-process"
                 If Not rpU.IsItValidQName(strValDadInfo, False) Then
                   strDadInfo = rpLang("CblvCmpSpecFuns", 6, 2, 1) & strKeyDadInfo & "=" _
                                      & strValDadInfo & rpLang("CblvCmpSpecFuns", 6, 2, 2)
                   GoTo ErrLabel
                 End If
              Case "foreign-key-no"
                 ' Accepts only values from 1 to 99 inclusive.
                 If rpU.ConvertToInt(strValDadInfo) < 1 Or rpU.ConvertToInt(strValDadInfo) > 99 Then
                   strDadInfo = rpLang("CblvCmpSpecFuns", 7, 9, 1)
                   GoTo ErrLabel
                 End If
              Case "app-type-meta"
                 ' No LCase is applied here, yet "YES" still matches "yes" because of Option
                 ' Compare Text. Accepted spellings collapse to "true" or "false".
                 Select Case strValDadInfo
                   Case "true", "yes", "1"
                     strValDadInfo = "true"
                   Case "false", "no", "0"
                     strValDadInfo = "false"
                   Case Else
                     strDadInfo = rpLang("CblvCmpSpecFuns", 6, 3, 1) & strValDadInfo _
                                        & rpLang("CblvCmpSpecFuns", 6, 3, 2)
                     GoTo ErrLabel
                 End Select
              ' Any key outside the four known names is an error, so supporting a new key requires
              ' a new Case branch.
              Case Else
                 strDadInfo = rpLang("CblvCmpSpecFuns", 6, 4, 1) & strKeyDadInfo _
                                    & rpLang("CblvCmpSpecFuns", 6, 4, 2)
                 GoTo ErrLabel
            End Select
            
            ' Writes the normalized pair back in place, so Join keeps the original entry order.
            astrDadInfo(lngDadInfo) = strKeyDadInfo & ":" & strValDadInfo
         Else
            astrDadInfo(lngDadInfo) = ""
         End If
      Next
      CreateStrDadInfo = Join(astrDadInfo, ";")
    
    Exit Function
    
' Error number 238 identifies dad-info failures. The function's result is not cleared here, so
' failure is signalled only through mobjError.
ErrLabel:
    With mobjError
     .ClassName = "CblvCmpSpecFuns"
     .Description = rpLang("CblvCmpSpecFuns", 6, 5, 1) & strDadInfo
     .Number = 238
     .ProcedureName = "CreateStrDadInfo"
   End With
    
  End Function

#End Region
#Region "Specific: character"

  Public Function CreateStrCharacter( _
                             ByRef objSegmentElem As MSXML2.IXMLDOMElement) _
                             As String
    Dim atrueInspart() As String
    Dim strErrMsg As String = ""
    Dim lngInsPart As Long
    Dim strCharacter As String
    Dim objCharacter As CblvCompositeProperty
    Dim strPartValueLCase As String
    Dim blnInsPart As Boolean
    
    ' These four parts are boolean flags normalized by the loop below.
    atrueInspart = New String() {"search", "sort", "personal", "internal"}
    
    CreateStrCharacter = Trim(rpU.GetAttribute(objSegmentElem, "character"))
    If CreateStrCharacter = "" Then Exit Function
      objCharacter = New CblvCompositeProperty
      If Not objCharacter.ReadContent("character", CreateStrCharacter) Then
        ' A parse failure passes the property object's own error through unchanged. The function
        ' then returns the raw attribute text.
        mobjError.AdoptContent(objCharacter.RpError)
        Exit Function
      End If
      
      With objCharacter
        ' A missing or empty main part defaults to "common". Every accepted value is stored
        ' lowercase, which the erase default below relies on.
        Select Case Trim(LCase(.GetPartValue("main")))
          Case "", "common"
          .SetPartValue("main", "common")
          Case "name", "id", "address", "property", "note"
          .SetPartValue("main", Trim(LCase(.GetPartValue("main"))))
          Case Else
          strErrMsg = "main (" & Trim(.GetPartValue("main")) _
                               & rpLang("CblvCmpSpecFuns", 9, 7, 3) & " common | name | id | address | property | note ."
          GoTo ErrLabel
        End Select
        
        ' Absent flags are left absent. Present flags accept only true/yes/false/no, in any case,
        ' and are rewritten as "true" or "false".
        For lngInsPart = 0 To UBound(atrueInspart)
          If .ExistPart(atrueInspart(lngInsPart)) Then
            strPartValueLCase = Trim(LCase(.GetPartValue(atrueInspart(lngInsPart))))
            blnInsPart = strPartValueLCase = "true" _
                         OrElse strPartValueLCase = "yes"
            If blnInsPart Then
              .SetPartValue(atrueInspart(lngInsPart), "true")
            Else
              blnInsPart = strPartValueLCase = "false" _
                           OrElse strPartValueLCase = "no"
              If blnInsPart Then
                .SetPartValue(atrueInspart(lngInsPart), "false")
              Else
                strErrMsg = atrueInspart(lngInsPart) & rpLang("CblvCmpSpecFuns", 9, 7, 3)
                GoTo ErrLabel
              End If
            End If
          End If
        Next
        
        ' Rejects any part name outside this fixed list.
        If Not .ExistOnlyPartsIn("main,erase,erase-value,force-id,search,sort,personal,internal") Then
          strErrMsg = " - " & rpLang("CblvCmpSpecFuns", 26, 14, 2) _
                               & " main, erase, erase-value, force-id, search, sort, personal, internal."
          GoTo ErrLabel
        End If
        
        ' An explicit erase value is validated. Without one, a default is derived: personal=true
        ' with internal not true gives "hash" for main name or id, and "pure" for any other main.
        If .ExistPart("erase") Then
          Select Case Trim(LCase(.GetPartValue("erase")))
            Case "none", "pure", "hash"
            .SetPartValue("erase", Trim(LCase(.GetPartValue("erase"))))
            Case Else
            strErrMsg = " erase - " & rpLang("CblvCmpSpecFuns", 26, 14, 2) _
                                 & " none, pure, hash."
            GoTo ErrLabel
          End Select
        Else
          If .GetPartBooleanVal("personal") And Not .GetPartBooleanVal("internal") Then
            Select Case .GetPartValue("main")
              Case "name", "id"
              .SetPartValue("erase", "hash")
              Case Else
              .SetPartValue("erase", "pure")
            End Select
          End If
        End If
        
        If .ExistPart("force-id") Then
          ' force-id must be an eight-digit number: 10000000 passes, 9999999 and 100000000 fail.
          If .GetPartNumberVal("force-id") < 10000000 Or .GetPartNumberVal("force-id") > 99999999 Then
            strErrMsg = " - " & rpLang("CblvCmpSpecFuns", 26, 15, 1)
            GoTo ErrLabel
          End If
        End If
        
        ' Clearing the number first ensures that only an error raised by CreateStrInitial triggers
        ' the check below, not a leftover one.
        mobjError.Number = 0
        strCharacter = Trim(.GetPartValue("erase-value"))
        If strCharacter <> "" Then
          ' The erase-value text goes through the same CreateStrInitial routine used for initial
          ' values, and its normalized result replaces the part.
          strCharacter = CreateStrInitial(objSegmentElem, False, , strCharacter)
          If mobjError.Number <> 0 Then
            strErrMsg = " erase-value. " & mobjError.Description
            GoTo ErrLabel
          Else
            .SetPartValue("erase-value", strCharacter)
          End If
        End If
        
				' When search is true and the element already has a non-empty index attribute,
				' that attribute is overwritten with "True".
				If .GetPartBooleanVal("search") And (rpU.GetAttribute(objSegmentElem, "index") <> "") Then objSegmentElem.setAttribute("index", "True")
        
      End With
      ' Rebuilds the attribute text from the normalized parts.
      CreateStrCharacter = objCharacter.ComposeContent()
    Exit Function
    
' Error number 18 identifies character failures. strErrMsg names the offending part or lists the
' allowed values.
ErrLabel:
    With mobjError
     .ClassName = "CblvCmpSpecFuns"
     .Description = rpLang("CblvCmpSpecFuns", 2, 6, 1) _
                       & " character." _
                       & rpLang("CblvCmpSpecFuns", 9, 7, 1) & strErrMsg
     .ProcedureName = "CreateStrCharacter"
     .Number = 18
   End With
    
  End Function
#End Region

End Class
