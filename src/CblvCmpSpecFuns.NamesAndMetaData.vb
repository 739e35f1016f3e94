' Checks XDS object names against length and character rules taken from the application settings,
' and rewrites report-definition XML through MSXML DOM calls. CompleteMetaData moves
' meta-data/meta-element entries into a meta_data area. IngeritMetaData copies a base document's
' meta_data area into a view. CreateAttrXTakeFormWay stores a resolved xtake-from-way path on a
' node, and two helpers clean label and short strings. Failures are reported by filling mobjError
' (class, localized description, number, procedure), and CreateAttrXTakeFormWay stops as soon as
' mobjError.Number is non-zero. Option Compare Text makes every = comparison on strings here
' case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.ControlChars
Imports VB = Microsoft.VisualBasic
Imports MSXML2
Partial Class CblvCmpSpecFuns
	
    ' <summary>
    ' Проверяет на синтаксическую корректность наименование XDS-объекта
    ' На вход принимает:
    '   strName     - имя объекта (наим-е области, свойства публ...)
    '   blnRootArea - Область верхнего уровня отчета (Тру) или нет
    '                 иначе Фолс
    ' </summary>
    Public Function IsNameValid(ByRef strName As String, _
							   Optional ByVal blnRootArea As Boolean = False) As Boolean
        Dim strChk As String
        Dim intChk As Short
        Dim intAsc As Short
        Dim objAppSets As CdatAppSets

        ' The settings object is read once and supplies the length limits and the switches for
        ' capital letters, dashes and underscores used by every check below.
        objAppSets = RpTransfer.rpSettings.AppSettings
        IsNameValid = True

        ' The effective minimum is the larger of 2 and SyntaxNamesMinLength; with a setting of 3,
        ' "ab" fails with number 30. This branch also stops empty names before Mid and Asc are
        ' used on the first character.
        If Len(strName) < 2 _
        Or Len(strName) < objAppSets.SyntaxNamesMinLength Then
            IsNameValid = False
            With mobjError
                .ClassName = "CblvCmplSpecFuns"
                .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 1, 8, 1) & strName & RpTransfer.rpLang("CblvCmpSpecFuns", 1, 8, 2)
                .Number = 30
                .ProcedureName = "IsNameValid"
            End With
        ElseIf Len(strName) > objAppSets.SyntaxNamesMaxLength Then
            IsNameValid = False
            With mobjError
                .ClassName = "CblvCmplSpecFuns"
                .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 1, 9, 1) & strName & RpTransfer.rpLang("CblvCmpSpecFuns", 1, 9, 2)
                .Number = 31
                .ProcedureName = "IsNameValid"
            End With
        Else
            ' Because comparison is textual, "None", "AND" or "Transformation" also match and jump
            ' to ReservedName (number 42).
            If strName = "none" _
            Or strName = "true" _
            Or strName = "false" _
            Or strName = "dkey" _
            Or strName = "skey" _
            Or strName = "and" _
            Or strName = "or" _
            Or strName = "not" _
            Or strName = "transformation" Then
                ' Зарезервированные слова
                GoTo ReservedName
            ElseIf strName = "x_common" And blnRootArea Then
                ' x_common is accepted only for a root area and skips all character checks;
                ' elsewhere it falls through to the normal rules, where the underscore may be
                ' rejected by settings.
                IsNameValid = True
                Exit Function
            End If
            ' Первый символ
            strChk = VB.Mid(strName, 1, 1)
            ' The first character must be a–z (codes 97–122), or A–Z (65–90) only when
            ' SyntaxNamesCapitalLetters is on; digits, dash, underscore and any other code fail
            ' with number 32.
            intChk = Asc(strChk)
            ' проверка на начальной буквы
            ' Малые латинские буквы
            If intChk >= 97 _
            And intChk <= 122 Then
            ElseIf intChk >= 65 _
            And intChk <= 90 _
            And objAppSets.SyntaxNamesCapitalLetters Then ' Заглавные латиснкие
            Else
                ' Если первый символ не будет определён
                ' как один из вышезаданных - ошибка!
                IsNameValid = False
                With mobjError
                    .ClassName = "CblvCmplSpecFuns"
                    ' The third text fragment is added only when capitals are disabled, so the
                    ' message mentions that restriction only in that case.
                    .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 1, 10, 1) & strName & RpTransfer.rpLang("CblvCmpSpecFuns", 1, 10, 2) & IIf(Not RpTransfer.rpSettings.AppSettings.SyntaxNamesCapitalLetters, RpTransfer.rpLang("CblvCmpSpecFuns", 1, 10, 3), "") & RpTransfer.rpLang("CblvCmpSpecFuns", 1, 10, 4)
                    .Number = 32
                    .ProcedureName = "IsNameValid"
                End With
                Exit Function
            End If
            ' Остальные символы
            ' Проверка*
            For intChk = 2 To Len(strName)
                strChk = VB.Mid(strName, intChk, 1)
                intAsc = Asc(strChk)
                ' And binds tighter than Or, so each range pairs correctly: dash 45, digits 48–57,
                ' A–Z, underscore 95 and a–z pass, anything else fails with number 36. The setting
                ' checks below then narrow this set.
                If intAsc = 45 _
                Or intAsc >= 48 _
                And intAsc <= 57 _
                Or intAsc >= 65 _
                And intAsc <= 90 _
                Or intAsc = 95 _
                Or intAsc >= 97 _
                And intAsc <= 122 Then
                Else
                    IsNameValid = False
                    With mobjError
                        .ClassName = "CblvCmplSpecFuns"
                        .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 1, 11, 1) & strName & RpTransfer.rpLang("CblvCmpSpecFuns", 1, 11, 2)
                        .Number = 36
                        .ProcedureName = "IsNameValid"
                    End With
                    Exit Function
                End If
                ' With capitals disabled, "aB" passes the character set test but fails here with
                ' number 33.
                If intAsc >= 65 _
                And intAsc <= 90 _
                And Not objAppSets.SyntaxNamesCapitalLetters Then
                    IsNameValid = False
                    With mobjError
                        .ClassName = "CblvCmplSpecFuns"
                        .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 1, 1) & strName & RpTransfer.rpLang("CblvCmpSpecFuns", 2, 1, 2)
                        .Number = 33
                        .ProcedureName = "IsNameValid"
                    End With
                    Exit Function
                End If
                ' Example: "ab-c" passes the set test, then fails here with number 34 if
                ' SyntaxNamesDashValid is off; underscores are treated the same way with number
                ' 35.
                If intAsc = 45 _
                And Not objAppSets.SyntaxNamesDashValid Then
                    IsNameValid = False
                    With mobjError
                        .ClassName = "CblvCmplSpecFuns"
                        .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 2, 1) & strName & RpTransfer.rpLang("CblvCmpSpecFuns", 2, 2, 2)
                        .Number = 34
                        .ProcedureName = "IsNameValid"
                    End With
                    Exit Function
                End If
                If intAsc = 95 _
                And Not objAppSets.SyntaxNamesUnderscoreValid Then
                    IsNameValid = False
                    With mobjError
                        .ClassName = "CblvCmplSpecFuns"
                        .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 3, 1) & strName & RpTransfer.rpLang("CblvCmpSpecFuns", 2, 3, 2)
                        .Number = 35
                        .ProcedureName = "IsNameValid"
                    End With
                    Exit Function
                End If
            Next intChk
            objAppSets = Nothing
        End If
        ' This exit keeps the normal path from falling into ReservedName, which is reached only by
        ' the GoTo.
        Exit Function

ReservedName: 
        IsNameValid = False
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 2, 4, 1) & strName & RpTransfer.rpLang("CblvCmpSpecFuns", 2, 4, 2)
            .Number = 42
            .ProcedureName = "IsNameValid"
        End With
    End Function
	
    ''' <summary>
    ''' Returns True when there is nothing to move or the move succeeded; returns False for Nothing
    ''' input, and for a non-repeatable non-DocumentDef segment after adopting error 784.
    ''' </summary>
    Public Function CompleteMetaData(ByRef objSegmElm As MSXML2.IXMLDOMElement) As Boolean
        CompleteMetaData = False

        If objSegmElm Is Nothing Then Exit Function
        '
        ' Перекачка из раздела meta-data в элементы (area)
        ' раздела <content> в подчинённую область meta_data.
        '
        ' перехватили раздел меты
        Dim objMDs As MSXML2.IXMLDOMNodeList
        Dim objMDElm As MSXML2.IXMLDOMElement
        Dim objAreaElm As MSXML2.IXMLDOMElement
        Dim objMetaAreaElm As MSXML2.IXMLDOMElement
        Dim objTmpAreaElm As MSXML2.IXMLDOMElement
        Dim objProperties As MSXML2.IXMLDOMNodeList
        Dim objPropertyElm As MSXML2.IXMLDOMNode
        Dim strSelParam As String
        Dim strReqParam As String

        ' The path is relative, so only meta-element children of a direct meta-data child are
        ' collected.
        objMDs = objSegmElm.selectNodes("meta-data/meta-element")
        '
        If objMDs.length > 0 Then
            ' Найдём область Meta_Data
            If objSegmElm.nodeName = "DocumentDef" Then
                ' In a DocumentDef the target is the content area named or based on x_common; in
                ' any other segment the segment element itself is the target.
                objTmpAreaElm = objSegmElm.selectSingleNode("content" & "/area[@name='x_common' or @based-on='x_common']")
            Else
                If Not RpTransfer.rXdU.IsSegmentRepeatable(objSegmElm) Then
                    mobjError.AdoptContent(RpTransfer.bdGenerateError(784, RpTransfer.rpLang("CblvCmpSpecFuns", 15, 4, 1) & RpTransfer.rXdU.GetOwnerDefName(objSegmElm, ""), "CblvCmpSpecFuns", "CompleteMetaData", RpTransfer.rXdU.GetSegmentReferenceInDocument(objSegmElm)))
                    Exit Function
                    ' Объявлениия не имеют мета
                End If
                objTmpAreaElm = objSegmElm
            End If
            objAreaElm = objTmpAreaElm
            '
            objMetaAreaElm = objAreaElm.selectSingleNode("area[@name='meta_data' and @short='md' and @meta='true']")
            If objMetaAreaElm Is Nothing Then
                objMetaAreaElm = RpTransfer.rpU.InsertElm(objAreaElm, "area", False, Nothing, "", False)
                objMetaAreaElm.setAttribute("label", "Meta data")
                objMetaAreaElm.setAttribute("name", "meta_data")
                objMetaAreaElm.setAttribute("order", "1000")
                objMetaAreaElm.setAttribute("meta", "true")
                objMetaAreaElm.setAttribute("short", "md")
            End If
            ' перекачка свойств и подчинённых узлов meta элементов
            strReqParam = "name()='" & Join(RpTransfer.rpCompleting.SpecFuns.GetXdsNodePotencialSubstructureList("meta-element"), "' or name()='") & "'"
            strSelParam = "name()='" & Join(RpTransfer.rpCompleting.SpecFuns.GetXdsNodePotencialPropertyList("meta-element", False, False), "' or name()='") & "'"
            For Each objMDElm In objMDs
                ' One new element is added per meta-element, in document order.
                objTmpAreaElm = RpTransfer.rpU.InsertElm(objMetaAreaElm, "element", False, Nothing, "", False)
                ' Свойства
                objProperties = objMDElm.selectNodes("@*[" & strSelParam & "]")
                For Each objPropertyElm In objProperties
                    ' Attributes are cloned, so the source nodes stay where they are until the
                    ' whole section is removed.
                    objTmpAreaElm.setAttributeNode(objPropertyElm.cloneNode(True))
                Next
                ' подчинённые элементы
                objProperties = objMDElm.selectNodes("*[" & strReqParam & "]")
                For Each objPropertyElm In objProperties
                    objTmpAreaElm.appendChild(objPropertyElm.cloneNode(True))
                Next
                ' Set after the copying, so meta is always "true" even if a copied attribute had
                ' another value.
                objTmpAreaElm.setAttribute("meta", "true")
                '
            Next

            ' Удаляем исходный раздел
            objSegmElm.removeChild(objSegmElm.selectSingleNode("meta-data"))
        End If
        CompleteMetaData = True
    End Function
	
	Public Sub IngeritMetaData(ByRef objIntoViewDocElm As MSXML2.IXMLDOMElement)
        '
        ' В подчинённых представлениях раздел Общее и Мета должен 
        ' наследоваться от базового документа
        ' Изменитей контент пердставления - тарнсформирует результат!!!
        '
        ' Защита: Выходим если нет раздела Общее
        '
        ' Надо найти исходный документ
        Dim objBaseDocElm As MSXML2.IXMLDOMElement
        Dim objMetaAreaElm As MSXML2.IXMLDOMElement ' реплицируется
        Dim objMetaElements As MSXML2.IXMLDOMNodeList ' элеметны меты
        Dim objMetaElm As MSXML2.IXMLDOMElement ' элемент метаданных
        Dim objXCommonAreaElm As MSXML2.IXMLDOMElement ' элемент xcommon представления
		
        ' The base document is found by the text of the view's view-of child.
        objBaseDocElm = RpTransfer.rXdU.GetDocElemByName(RpTransfer.rpU.GetChildNdText(objIntoViewDocElm, "view-of"), objIntoViewDocElm, False, "")
        objMetaAreaElm = objIntoViewDocElm.selectSingleNode("content/area[@name='x_common']/area[@name='meta_data']")
        '
        objXCommonAreaElm = objIntoViewDocElm.selectSingleNode("content/area[@name='x_common']")
        ' Without a base document or a view x_common area nothing changes, and any existing
        ' meta_data area in the view is kept.
        If objBaseDocElm Is Nothing Or objXCommonAreaElm Is Nothing Then Exit Sub
        ' The view's own meta_data area is dropped first; if the base has none, the view ends up
        ' without one.
        If Not objMetaAreaElm Is Nothing Then
            objXCommonAreaElm.removeChild(objMetaAreaElm)
        End If
        objMetaAreaElm = objBaseDocElm.selectSingleNode("content/area[@name='x_common']/area[@name='meta_data']")
        If objMetaAreaElm Is Nothing Then Exit Sub

        ' Вставляем реплику (у неё по сути ссылка на базу)
        objMetaAreaElm = objXCommonAreaElm.appendChild(objMetaAreaElm.cloneNode(True))
        ' Each named element gets its own path; an element named "author" gets
        ' "/x_common/meta_data/author". Elements without a name are not marked.
        objMetaAreaElm.setAttribute("view-of", "/x_common/meta_data")

        objMetaElements = objMetaAreaElm.selectNodes("element[@name]")
        For Each objMetaElm In objMetaElements
            objMetaElm.setAttribute("view-of", "/x_common/meta_data/" & objMetaElm.getAttribute("name"))
        Next
	End Sub
	
    Public Function CreateAttrXTakeFormWay(ByRef objServiceSegmentNode As MSXML2.IXMLDOMNode) As Boolean
        ' Модифицирует значение атрибута take-from в естественный xpath
		Dim objCurElm As MSXML2.IXMLDOMElement
		Dim objParentElm As MSXML2.IXMLDOMElement
		Dim strParentWay As String
		Dim strViewName As String
		
		objCurElm = objServiceSegmentNode
		objParentElm = objServiceSegmentNode.parentNode
		strViewName = objCurElm.getAttribute("name")
		' getAttribute returns Null when the attribute is missing; an existing value means the
		' node is already resolved, so repeated calls return True at once.
		If Not IsDBNull(objCurElm.getAttribute("xtake-from-way")) Then
			CreateAttrXTakeFormWay = True
			Exit Function
			
			' может быть уже заюиты
		End If
        ' The path is built on the parent area's stored value, so parent areas are expected to be
        ' resolved before their children.
        If objParentElm.nodeName = "area" Then
            strParentWay = objParentElm.getAttribute("xtake-from-way")
        Else
            strParentWay = ""
        End If
        '
		Dim strWay As String
		
		If IsDBNull(objCurElm.getAttribute("take-from")) Then
			strWay = strParentWay & "/*[@name='" & strViewName & "']"
			objCurElm.setAttribute("xtake-from-way", strWay)
			CreateAttrXTakeFormWay = True
		Else
			' занимаемся разификацией ссылок
			strWay = ReplaceDashesByNamesFromParentSourceWay(CStr(objCurElm.getAttribute("take-from")), strParentWay, objServiceSegmentNode.nodeName)
            If mobjError.Number <> 0 Then Exit Function
            '
			strWay = RpTransfer.rXdU.ConvertReferenceToXDSPath(strWay, True, False)
            If mobjError.Number <> 0 Then Exit Function
            '
			objCurElm.setAttribute("xtake-from-way", strWay)
			CreateAttrXTakeFormWay = True
		End If
    End Function
	
    Public Function CreateStrLabel(ByRef strSegmentAttribute As String, ByRef strSourceAttribute As String, ByRef blnIsNotSegmentAttrDefined As Boolean) As String
        ' Аналогично стандарту
        ' курсовые скобки заменяем, на синие скобки
        ' doubl кавычки заменяем на синие кавычки
        ' а дальше просто выыбираем
		If Left(strSegmentAttribute, 1) = "'" And Right(strSegmentAttribute, 1) = "'" And Len(strSegmentAttribute) > 1 Then
			strSegmentAttribute = Mid(strSegmentAttribute, 2, Len(strSegmentAttribute) - 2)
		End If
		If Left(strSegmentAttribute, 1) = """" And Right(strSegmentAttribute, 1) = """" And Len(strSegmentAttribute) > 1 Then
			strSegmentAttribute = Mid(strSegmentAttribute, 2, Len(strSegmentAttribute) - 2)
		End If
		' The source attribute is used when the segment value is flagged as undefined.
		If blnIsNotSegmentAttrDefined Then
			CreateStrLabel = strSourceAttribute
		Else
			CreateStrLabel = strSegmentAttribute
		End If
		' Double quotes, single quotes and backslash-free separators are mapped: quotes become ´,
		' ~ / and | become -, $ becomes S and ; becomes a comma. Example: Cost/Unit; "net" becomes
		' Cost-Unit, ´net´.
		If InStr(1, CreateStrLabel, """", CompareMethod.Text) > 0 Then
			CreateStrLabel = Replace(CreateStrLabel, """", "´")
		End If
		If InStr(1, CreateStrLabel, "'", CompareMethod.Text) > 0 Then
			CreateStrLabel = Replace(CreateStrLabel, "'", "´")
		End If
		If InStr(1, CreateStrLabel, "~", CompareMethod.Text) > 0 Then
			CreateStrLabel = Replace(CreateStrLabel, "~", "-")
		End If
		If InStr(1, CreateStrLabel, "$", CompareMethod.Text) > 0 Then
			CreateStrLabel = Replace(CreateStrLabel, "$", "S")
		End If
		If InStr(1, CreateStrLabel, "/", CompareMethod.Text) > 0 Then
			CreateStrLabel = Replace(CreateStrLabel, "/", "-")
		End If
		If InStr(1, CreateStrLabel, "|", CompareMethod.Text) > 0 Then
			CreateStrLabel = Replace(CreateStrLabel, "|", "-")
		End If
		If InStr(1, CreateStrLabel, ";", CompareMethod.Text) > 0 Then
			CreateStrLabel = Replace(CreateStrLabel, ";", ",")
		End If
    End Function
	
    Public Function CreateStrShort(ByRef strSegmentAttribute As String, ByRef strSegmentName As String) As String
        ' если имя InsteadName проходит проверку на кор-ть сихваола, но это и есть значение атрибута short
        ' если атрибут пустой, то берём из соотвествующей ом процедуре функции ShortDown(strInsteadName)
        '
        If strSegmentAttribute = "" Then
            CreateStrShort = RpTransfer.rXdU.ShortDownText(strSegmentName)
        Else
            If IsShortValid(strSegmentAttribute) Then CreateStrShort = strSegmentAttribute Else CreateStrShort = strSegmentAttribute
        End If
    End Function
End Class
