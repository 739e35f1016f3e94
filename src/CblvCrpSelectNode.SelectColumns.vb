' Builds the SQL column list for a select node by appending aliased column expressions to
' mstrColumns. Each expression comes from ParseItem applied to "/dp" plus a dad-path read from XDS
' definition elements. GetSelNdColumns handles the ordinary select: it resolves each owner content
' element to its source definition through GetSourceElem and writes the parsed column back onto
' the element as select-ref. GetLexColumns adds the lexicon value and offer columns. GetQkoColumns
' fills the module fields mstrQkoFKey, mstrQkoSKey and mstrQkoFld, then adds the key, field,
' filter and count columns. Each function returns True only when it reaches its last line, so a
' False result can leave mstrColumns partly filled, and Option Compare Text makes string
' comparisons here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class CblvCrpSelectNode

  '---------------------------------------------------------------------------------------
  ' Modul      : CblvCrpSelectNode
  ' Date & Time: 11.08.2007
  ' Purpose    : Class for Select-Source
  '---------------------------------------------------------------------------------------

  Private Function GetSelNdColumns(Optional ByRef strIntfDocNm As String = "", _
        Optional strPskById As String = "", _
        Optional strFrgnKeyList As String = "") As Boolean

    '---------------------------------------------------------------------------------------
    ' Procedure : GetSelNdColumns
    ' Date&Time : 17.04.2009, 15:53
    '---------------------------------------------------------------------------------------
    '
    Dim objOwnerDef As MSXML2.IXMLDOMElement
    Dim lstSrcEnts As MSXML2.IXMLDOMNodeList
    Dim objSrcEntElm As MSXML2.IXMLDOMElement
    Dim objSrcEltElm As MSXML2.IXMLDOMElement
    Dim objSrcLabElm As MSXML2.IXMLDOMElement
    Dim objSrcLabDiff As MSXML2.IXMLDOMElement
    Dim lstSelRef() As String
    Dim lstNxtCol() As String
    '
    Dim lngIndex As Integer
    '
    Dim strSrcCol As String
    Dim strKeyPth As String
    Dim strPckSrc As String
    Dim strDivPth As String
    '
    objOwnerDef = RpTransfer.rXdU.GetOwnerDefNode(mobjSelNdElm)
    ' Picks the owner's content elements that belong to this select, matching mstrSelectNum
    ' against pseudo-subarea-no when building for a pseudo source and against select-num
    ' otherwise.
    lstSrcEnts = objOwnerDef.selectNodes("./content//element[@" _
          & IIf(mblnForPseud, "pseudo-subarea-no", "select-num") & "='" _
          & mstrSelectNum _
          & "']")
    'always add the pdk-value of the quote-entity
    RpTransfer.rpU.AddStringToArray(mstrColumns, ParseItem("/dp" _
          & mobjSrcDocDefElm.getAttribute("pdk-dad-path")) _
          & " as 'pdk'")
    'determine column for label-difference
    If strIntfDocNm <> "" Then
      ' The alias uses the id of the owner's x_common label element, while the column path comes
      ' from the source document's label element, so both lookups must find an element.
      objSrcLabDiff = objOwnerDef.selectSingleNode("content/area[@name='x_common']/element[@name='label']")
      objSrcLabElm = mobjSrcDocDefElm.selectSingleNode("content/area[@name='x_common']/element[@name='label']")
      RpTransfer.rpU.AddStringToArray(mstrColumns, ParseItem("/dp" _
            & objSrcLabElm.getAttribute("dad-path")) _
            & " as 'E" _
            & objSrcLabDiff.getAttribute("id") _
            & "'")
      ' A nonzero mobjError number ends the build with False, and the columns already added stay
      ' in mstrColumns.
      If mobjError.Number <> 0 Then Exit Function
    End If
    'determine columns for pseudo-key and level-1-key, if needed
    If strPskById <> "" Then
      'level-1
      strKeyPth = GetKeyDadPathByXId(strPskById, _
            RpTransfer.rpU.GetChildNdText(mobjSrcDocDefElm, "name"), "p")
      If strKeyPth <> "" Then
        RpTransfer.rpU.AddStringToArray(mstrColumns, ParseItem("/dp" _
              & strKeyPth) _
              & " as 'psk'")
        ' A level-1 path with five or more segments also gets a level-2 'tak' column. For example,
        ' "/a/b/c/d" splits into 5 parts and qualifies, while "/a/b/c" gives 4 and does not.
        If Split(strKeyPth, "/").Length > 4 Then
          'level-2
          strKeyPth = GetKeyDadPathByXId(strPskById, _
                RpTransfer.rpU.GetChildNdText(mobjSrcDocDefElm, "name"), "a")
          If strKeyPth <> "" Then
            RpTransfer.rpU.AddStringToArray(mstrColumns, ParseItem("/dp" _
                  & strKeyPth) _
                  & " as 'tak'")
          End If
        End If
      End If
    End If
    'check for quote-insle-key
    If strFrgnKeyList <> "" Then
      ' Each ';'-separated entry is a one-character key type followed by the id, and the whole
      ' entry becomes the alias. Entries whose key path resolves to empty are skipped.
      lstSelRef = Split(strFrgnKeyList, ";")
      For lngIndex = 0 To UBound(lstSelRef)
        strKeyPth = GetKeyDadPathByXId(Mid(lstSelRef(lngIndex), 2), _
              RpTransfer.rpU.GetChildNdText(mobjSrcDocDefElm, "name"), _
              Left(lstSelRef(lngIndex), 1))
        If strKeyPth <> "" Then
          RpTransfer.rpU.AddStringToArray(mstrColumns, ParseItem("/dp" _
                & strKeyPth) _
                & " as '" & lstSelRef(lngIndex) _
                & "'")
        End If
      Next
    End If
    ' With no matching content elements the function returns False here, so the next-col-list
    ' columns further down are not added either.
    If lstSrcEnts.length = 0 Then Exit Function
    'get the pcd-attributes
    For Each objSrcEntElm In lstSrcEnts
      ' Entities without a resolvable source definition get no column and no select-ref.
      objSrcEltElm = GetSourceElem(objSrcEntElm, strIntfDocNm)
      If objSrcEltElm Is Nothing Then _
            GoTo NxtEnt
      strSrcCol = "/dp" _
            & RpTransfer.rpU.GetAttribute(objSrcEltElm, "dad-path")
      strSrcCol = ParseItem(strSrcCol)
      If mobjError.Number <> 0 Then Exit Function
      'add source-column
      If IsDBNull(objSrcEntElm.getAttribute("specific-num")) _
            Or mblnShowRepts _
            Then
        ' An entity with a specific-num gets a column only when mblnShowRepts is set. The alias is
        ' 'E' followed by the entity id.
        RpTransfer.rpU.AddStringToArray(mstrColumns, strSrcCol _
              & " as 'E" _
              & RpTransfer.rpU.GetAttribute(objSrcEntElm, "id") _
              & "'")
        ' When the text before the colon in the source attribute is count, a second column with
        ' the same expression plus _chng is added, aliased 'man' followed by the id.
        If RpTransfer.rpU.SubstrBefore(RpTransfer.rpU.GetAttribute(objSrcEltElm, _
              "source"), ":") = "count" Then
          'add compare column like 'pusl_chng as 'man123''
          RpTransfer.rpU.AddStringToArray(mstrColumns, strSrcCol _
                & "_chng as 'man" _
                & RpTransfer.rpU.GetAttribute(objSrcEntElm, "id") _
                & "'")
        End If
      End If
      'check for selection-source-reference
      If strIntfDocNm <> "" Then
        ' With an interface document, an existing select-ref stays in front, so the new column is
        ' appended to a comma-separated value.
        strPckSrc = RpTransfer.rpU.GetAttribute(objSrcEntElm, "select-ref")
        If strPckSrc <> "" Then
          strSrcCol = strPckSrc _
                & "," _
                & strSrcCol
        End If
      End If
      ' select-ref is written for every resolved entity, including those whose column was skipped
      ' above because of specific-num.
      objSrcEntElm.setAttribute("select-ref", strSrcCol)
NxtEnt:
    Next
    'add columns to take from where linked
    'Sub-behaviour: next-source
    strDivPth = RpTransfer.rpU.GetAttribute(mobjSelNdElm, "source-behaviour")
    ' next-col-list is read as a word value from the select node's source-behaviour attribute and
    ' holds comma-separated entries.
    strPckSrc = RpTransfer.rpU.GetWordValue(strDivPth, "next-col-list")
    If strPckSrc <> "" Then
      lstNxtCol = Split(strPckSrc, ",")
      For lngIndex = 0 To UBound(lstNxtCol)
        ' Each entry needs at least three '~'-separated parts. Part 0 is ignored, and parts 1 and
        ' 2 lose their first two characters before being used as document name and reference path.
        ' Entries whose element is not found are skipped.
        objSrcEltElm = objOwnerDef.selectSingleNode(( _
                RpTransfer.rXdU.XdsFinalDocRef & "[name='" _
                & Mid(Split(lstNxtCol(lngIndex), "~")(1), 3) _
                & "']/content" _
                & RpTransfer.rXdU.ConvertReferenceToXDSPath(Mid(Split(lstNxtCol(lngIndex), "~")(2), 3))))
        If objSrcEltElm Is Nothing = False Then
          strSrcCol = "/dp" _
                   & RpTransfer.rpU.GetAttribute(objSrcEltElm, "dad-path")
          strSrcCol = ParseItem(strSrcCol)
          RpTransfer.rpU.AddStringToArray(mstrColumns, strSrcCol _
                      & " as 'E" _
                      & RpTransfer.rpU.GetAttribute(objSrcEltElm, "id") _
                      & "'")
        End If
      Next
    End If
    GetSelNdColumns = True

  End Function
  ''' <summary>
  ''' Without an interface document name, the XPath stored in the element's xsource-way attribute
  ''' (xpsource-way for pseudo builds) is evaluated relative to the element. With a name,
  ''' redirect-ref leads to an interface entry whose take-from-way then names the content element.
  ''' Returns Nothing when the input is Nothing or the interface lookup fails.
  ''' </summary>
  Private Function GetSourceElem(ByRef objSegmElm As MSXML2.IXMLDOMElement, _
        Optional ByRef strIntfDocNm As String = "") As MSXML2.IXMLDOMElement

    '---------------------------------------------------------------------------------------
    ' Procedure : GetSourceElem
    ' Date&Time : 20.02.2007, 11:36
    ' Purpose   : get or set the source-defElem
    '---------------------------------------------------------------------------------------
    '
    If objSegmElm Is Nothing Then Exit Function
    If strIntfDocNm = "" Then
      GetSourceElem = objSegmElm.selectSingleNode(objSegmElm.getAttribute( _
            "x" & IIf(mblnForPseud, "p", "") & "source-way"))
    Else
      ' These paths start at /XDS, so objSegmElm only supplies the document that is searched.
      GetSourceElem = objSegmElm.selectSingleNode( _
            "/XDS/Final_Definitions/Definition_Group/DocumentDef" _
            & "[name='" & strIntfDocNm & "']" _
            & "/interfaces" _
            & RpTransfer.rXdU.ConvertSimpRefToXDSPath( _
            RpTransfer.rpU.GetAttribute(objSegmElm, "redirect-ref")))
      If GetSourceElem Is Nothing Then Exit Function
      GetSourceElem = objSegmElm.selectSingleNode(( _
              "/XDS/Final_Definitions/Definition_Group/DocumentDef" _
              & "[name='" & strIntfDocNm & "']" _
              & "/content" _
              & RpTransfer.rpU.GetAttribute(GetSourceElem, "take-from-way")))
    End If

  End Function
  ''' <summary>
  ''' Adds the lexicon 'value' column and, when configured, an 'offer' column, both resolved from
  ''' mstrLexAttr against the source document's content.
  ''' </summary>
  Private Function GetLexColumns() As Boolean

    '---------------------------------------------------------------------------------------
    ' Procedure : GetLexColumns
    ' Date&Time : 17.04.2009, 14:42
    ' Purpose   : get the Lexicon-column-definitions
    '            <content>
    '              <lexicon-column source=":val" selection-ref="val" show-code="no"/>
    '           </content>
    '---------------------------------------------------------------------------------------
    '
    Dim objSrcContElm As MSXML2.IXMLDOMElement
    '
    ' get the lexicon-column-code
    objSrcContElm = mobjSrcDocDefElm.selectSingleNode("content" _
          & RpTransfer.rXdU.ConvertReferenceToXDSPath( _
          RpTransfer.rpU.GetWordValue(mstrLexAttr, "value")))
    ' When the value column can't be resolved, the select node's lexicon attribute is cleared and
    ' the function returns False.
    If objSrcContElm Is Nothing Then
      mobjSelNdElm.setAttribute("lexicon", "")
      Exit Function
    End If
    'add as 'value'
    RpTransfer.rpU.AddStringToArray(mstrColumns, ParseItem("/dp" _
          & RpTransfer.rpU.GetAttribute(objSrcContElm, "dad-path")) _
          & " as 'value'")
    'in most cases the offer-column is same than the value-column, but it could be different
    If InStr(1, mstrLexAttr, ";offer:") > 1 Then
      ' The offer part is looked up only when ";offer:" occurs after the first character of
      ' mstrLexAttr. If it can't be resolved, no offer column is added and the function still
      ' returns True.
      objSrcContElm = mobjSrcDocDefElm.selectSingleNode("content" _
            & RpTransfer.rXdU.ConvertReferenceToXDSPath( _
            RpTransfer.rpU.GetWordValue(mstrLexAttr, "offer")))
      If objSrcContElm Is Nothing = False Then
        'add as 'offer'
        RpTransfer.rpU.AddStringToArray(mstrColumns, ParseItem("/dp" _
              & RpTransfer.rpU.GetAttribute(objSrcContElm, "dad-path")) _
              & " as 'offer'")
      End If
    End If
    GetLexColumns = True

  End Function
  ''' <summary>
  ''' The three mstrQko fields are reset on every call, so values from an earlier qko never carry
  ''' over.
  ''' </summary>
  Private Function GetQkoColumns(Optional ByRef strIntfDocNm As String = "", _
        Optional ByRef blnQkoSpecAdd As Boolean = False) As Boolean

    '---------------------------------------------------------------------------------------
    ' Procedure : GetQkoColumns
    ' Date&Time : 21.06.2007, 15:15
    ' Purpose   : define the selection statement for the qko
    '---------------------------------------------------------------------------------------
    '
    Dim objSrcEltElm As MSXML2.IXMLDOMElement
    Dim strDumCol As String
    '
    ' Initialize the module variables
    mstrQkoFKey = ""
    mstrQkoSKey = ""
    mstrQkoFld = ""
    ' For an own qko, the key comes from the select node's key-dad-path, but only when a select
    ' number is set. The field comes from the qko element itself.
    If mblnQkoOwn Then
      If mstrSelectNum <> "" Then
        mstrQkoFKey = ParseItem("/dp" _
              & RpTransfer.rpU.GetAttribute(mobjSelNdElm, "key-dad-path"))
      End If
      mstrQkoFld = ParseItem("/dp" _
            & RpTransfer.rpU.GetAttribute(mobjQkoElm, "dad-path"))
    Else
      If RpTransfer.rpU.GetWordValue(mstrQkoAttr, "source") _
            = "foreign" Then
        mstrQkoFKey = ParseItem("/dp" _
              & mobjSrcDocDefElm.getAttribute("pdk-dad-path"))
        ' The value "x" only marks that a specific key is wanted. It is replaced below by the
        ' psk-dad-path of the nearest source element or ancestor that has a nonempty one, and
        ' becomes empty if none does.
        If RpTransfer.rpU.ConvAttrToLngLng(mobjQkoElm, _
              "specific-num") > 0 Then

          mstrQkoSKey = "x"
        End If
      Else
        ' Non-foreign sources combine the select node's key path with the document's pdk path
        ' through ParseFrgnKey.
        mstrQkoFKey = ParseFrgnKey("/dp" _
              & RpTransfer.rpU.GetAttribute(mobjSelNdElm, "key-dad-path"), _
              "/dp" & mobjSrcDocDefElm.getAttribute("pdk-dad-path"))
      End If
      ' In this branch the field always comes from the resolved source element, not from the qko
      ' element.
      objSrcEltElm = GetSourceElem(mobjQkoElm, strIntfDocNm)
      mstrQkoFld = ParseItem("/dp" _
            & RpTransfer.rpU.GetAttribute(objSrcEltElm, "dad-path"))
      If mstrQkoSKey = "x" Then
        mstrQkoSKey = RpTransfer.rpU.GetChildNdAttr(objSrcEltElm, _
              "ancestor-or-self::*[@psk-dad-path[.!='']]", "psk-dad-path")
        If mstrQkoSKey <> "" Then _
              mstrQkoSKey = ParseItem("/dp" & mstrQkoSKey)
      End If
      Select Case RpTransfer.rpU.GetWordValue(mstrQkoAttr, "source")
      Case "used", "all"
        ' For used and all sources, the qko element's own column is the fallback. For example,
        ' field F and fallback D give "CASE WHEN F IS NULL THEN D ELSE F END".
        strDumCol = ParseItem("/dp" _
              & RpTransfer.rpU.GetAttribute(mobjQkoElm, "dad-path"), True)
        mstrQkoFld = "CASE WHEN " _
              & mstrQkoFld _
              & " IS NULL" _
              & " THEN " _
              & strDumCol _
              & " ELSE " _
              & mstrQkoFld _
              & " END"
      End Select
    End If
    'add column for uid if not forPseudo or
    'if master or pseudo-master is qko
    If (mstrQkoFKey <> "" _
          And blnQkoSpecAdd = False _
          And mblnQkoPrF = False) Then
      ' The key and skey columns are skipped when blnQkoSpecAdd or mblnQkoPrF is set.
      RpTransfer.rpU.AddStringToArray(mstrColumns, mstrQkoFKey _
            & " as 'key'")
    End If
    If (mstrQkoSKey <> "" _
          And blnQkoSpecAdd = False _
          And mblnQkoPrF = False) Then
      RpTransfer.rpU.AddStringToArray(mstrColumns, mstrQkoSKey & " as 'skey'")
    End If
    ' The field column is always added. The filter that follows is "MAX(LOWER(field))" when
    ' counting and "LOWER(field)" otherwise.
    RpTransfer.rpU.AddStringToArray(mstrColumns, mstrQkoFld & " as 'field'")
    'add column for filter
    RpTransfer.rpU.AddStringToArray(mstrColumns, _
          IIf(mblnCntQko, "MAX(", "") _
          & "LOWER(" _
          & mstrQkoFld _
          & IIf(mblnCntQko, ")", "") _
          & ") as 'filter'")
    'add column for information-text and icon
    If AddQkoInfoCol(strIntfDocNm) = False Then Exit Function
    'add additional column for count
    If mblnCntQko Then
      ' Reached only if AddQkoInfoCol succeeded. Otherwise the function has already returned False
      ' without adding the count column.
      RpTransfer.rpU.AddStringToArray(mstrColumns, "count(*) as 'cnt'")
    End If
    GetQkoColumns = True

  End Function

End Class
