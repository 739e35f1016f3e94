Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvCrpSelectNode

	Private Function TranslateFunctnToWhere( _
		ByRef strFnExpress As String, _
		ByRef blnOwnAsForeign As Boolean, _
		ByRef strIntfDocNm As String) _
		As String

		Dim strWhereClausePart As String = ""
		Dim bytEmbedding As Short
		Dim bytSequence As Short
		Dim strValue As String
		Dim arrConditions() As String
		Dim strFilterValue As String
		Dim strFunctName As String
		Dim bytFnStartsAt As Short
		Dim blnIgnoreLastOp As Boolean

		If blnOwnAsForeign Then
			' Option Compare Text makes these string tests case-insensitive.
			If strFnExpress = "~fnuserId~bl~br" Then
				strWhereClausePart = "[userId]"
				GoTo SkipOnIntNotOnExt
			ElseIf rpU.StartsWith(strFnExpress, "~fnabs~bl~") Then
				'do nothing
			ElseIf Left(strFnExpress, 18) = "~fnCurrentUser~bl~" Then
				strWhereClausePart = TranslateCurrentUserToWhere(strFnExpress, False)
				' An empty translation is recorded in mobjError as number 555, but "" is still
				' returned so design work can continue.
				If strWhereClausePart = "" Then
					'workaround!  allow user to proceed at design time
					With mobjError
						.ClassName = "CblvCrpSelectNode"
						.Description = rpLang("CblvCrpSelectNode", 1, 2, 1, False, "", False) & rpU.SubstrBefore(rpU.SubstrAfter(strFnExpress, "~"), "~") & rpLang("CblvCrpSelectNode", 1, 2, 2, False, "", False) & strFnExpress & rpLang("CblvCrpSelectNode", 1, 2, 3, False, "", False) & rpU.GetChildNdText(rXdU.GetOwnerDefNode(mobjSrcDocDefElm, False), "name") & ". " & rpLang("CblvCrpSelectNode", 1, 2, 4, False, "", False)
						.Number = 555
						.ProcedureName = "TranslateFunctnToWhere"
					End With
				End If
				GoTo SkipOnIntNotOnExt
			Else
				'defined error function
				With mobjError
					.ClassName = "CblvCrpSelectNode"
					.Description = rpLang("CblvCrpSelectNode", 1, 2, 1, False, "", False) & rpU.SubstrBefore(rpU.SubstrAfter(strFnExpress, "~"), "~") & rpLang("CblvCrpSelectNode", 1, 2, 2, False, "", False) & strFnExpress & rpLang("CblvCrpSelectNode", 1, 2, 3, False, "", False) & rpU.GetChildNdText(rXdU.GetOwnerDefNode(mobjSrcDocDefElm, False), "name") & "."
					.Number = 555
					.ProcedureName = "TranslateFunctnToWhere"
				End With
				GoTo SkipOnIntNotOnExt
			End If
		Else
			If (strFnExpress = "~fnsourceDKey~bl~br") And (mstrMainTable <> "") Then
				' mstrMainTable holds "table as alias", and the key column is qualified by the
				' alias.
				strWhereClausePart = rpU.SubstrAfter(mstrMainTable, " as ") & ".pdk"
				GoTo SkipOnIntNotOnExt

			ElseIf (strFnExpress = "~fnmaxSourceDKey~bl~br") Then
				strWhereClausePart = "(SELECT MAX(pdk) FROM " & rpU.SubstrBefore(mstrMainTable, " as ") & ")"
				GoTo SkipOnIntNotOnExt

			ElseIf Left(strFnExpress, 18) = "~fnCurrentUser~bl~" Then
				strWhereClausePart = TranslateCurrentUserToWhere(strFnExpress, True)
				If strWhereClausePart = "" Then
					'workaround!  allow user to proceed at design time
					With mobjError
						.ClassName = "CblvCrpSelectNode"
						.Description = rpLang("CblvCrpSelectNode", 1, 2, 1, False, "", False) & rpU.SubstrBefore(rpU.SubstrAfter(strFnExpress, "~"), "~") & rpLang("CblvCrpSelectNode", 1, 2, 2, False, "", False) & strFnExpress & rpLang("CblvCrpSelectNode", 1, 2, 3, False, "", False) & rpU.GetChildNdText(rXdU.GetOwnerDefNode(mobjSrcDocDefElm, False), "name") & ". " & rpLang("CblvCrpSelectNode", 1, 2, 4, False, "", False)
						.Number = 555
						.ProcedureName = "TranslateFunctnToWhere"
					End With
				End If
				GoTo SkipOnIntNotOnExt
			End If
		End If

		' Without an "~in" token, or an "~a" token in own-as-foreign mode, the whole expression
		' becomes one variable node named after the function.
		If Not( _
			InStr(1, strFnExpress, "~in", CompareMethod.Text) > 0 Or _
			(InStr(1, strFnExpress, "~a", CompareMethod.Text) > 0 And blnOwnAsForeign)) Then
			strWhereClausePart = InsertVarNd(strFnExpress, False, "", "", rpU.SubstrBefore(rpU.SubstrAfter(strFnExpress, "~fn"), "~"))
			GoTo SkipOnIntNotOnExt
		End If

		arrConditions = Split(strFnExpress, "~")
		' This drops the "fn" prefix, so "fnnot" yields "not(".
		strFunctName = Right(arrConditions(1), Len(arrConditions(1)) - 2) & "("
		bytEmbedding = 1
		bytFnStartsAt = 1

		For bytSequence = 3 To UBound(arrConditions) - 1
			strFilterValue = ""
			GoTo CheckLevel
DoNext:
			strValue = arrConditions(bytSequence)
			strFilterValue = strFilterValue & "~" & strValue

			'see on which level of embedding the value is:
			If Left(strValue, 1) = "b" Then
				If Left(strValue, 2) = "br" Then
					bytEmbedding = bytEmbedding - 1
					If bytEmbedding = bytFnStartsAt Then
						bytFnStartsAt = 0
					End If
				Else
					bytEmbedding = bytEmbedding + 1
				End If
			End If

			bytSequence = bytSequence + 1

CheckLevel:
			' And binds tighter than Or, so both tests need embedding level 1. A "br" or "dc"
			' inside a nested "bl" stays part of the current argument.
			If bytEmbedding = 1 And Left(rpU.GetArrItemText(arrConditions, bytSequence), 2) = "br" Or _
				bytEmbedding = 1 And Left(rpU.GetArrItemText(arrConditions, bytSequence), 2) = "dc" Then
				' The flag is ByRef output. Resetting it keeps a flag from one argument from
				' carrying into the next.
				blnIgnoreLastOp = False
				strFunctName = strFunctName & _
					TranslateFilterToWhere(strFilterValue, blnOwnAsForeign, False, strIntfDocNm, blnIgnoreLastOp) & _
					IIf(blnIgnoreLastOp And arrConditions(1) = "fnnot", " = 1", "") & _
					IIf(arrConditions(bytSequence) = "dc", ", ", ")")
				GoTo SkipTotal
			End If

			GoTo DoNext
SkipTotal:
		Next bytSequence

		strWhereClausePart = strFunctName

SkipOnIntNotOnExt:
		Return strWhereClausePart

	End Function

	Private Function TranslateCurrentUserToWhere( _
		ByRef strFnExpress As String, _
		Optional ByVal blnForSelNd As Boolean = False) _
		As String

		Dim strWhereIfUserRegd As String = ""
		Dim objUserRegDefElm As IXMLDOMElement
		Dim strDadPath As String = ""
		Dim strProperty As String
		Dim blnOwnAsForeign As Boolean
		Dim strValue As String

		'set output strings
		TranslateCurrentUserToWhere = ""

		'get the name of the variable and assign by default equality
		strValue = rpU.SubstrBefore(rpU.SubstrAfter(strFnExpress, "~bl"), "~br")
		' A trailing "/@name" selects a key kind (dkey, skey, fdkey or fskey) for CheckKeyRef or
		' GetDadPathFor.
		strProperty = rpU.SubstrAfterLast(strValue, "/@")
		If strProperty <> "" Then strValue = rpU.SubstrBeforeLast(strValue, "/@")

		objUserRegDefElm = rpCreatingPgs.UsersRegDefDocElem
		' Without a users-register definition nothing can be resolved, so "" is returned.
		If objUserRegDefElm Is Nothing Then Exit Function

		If blnForSelNd Then
			'for the source doc def node:
			strWhereIfUserRegd = InsertVarNd("~fnuserId~bl~br", True, "", "", "userId")
		Else
			strWhereIfUserRegd = "[userId]"
		End If

		'see if it's related to the dp file
		If InStr(strValue, "~jd", CompareMethod.Text) > 1 Then

			blnOwnAsForeign = IIf(strProperty = "", False, True)
			'first convert to dp path
			strValue = ConvertRefsToDP(strValue, strDadPath, blnOwnAsForeign, rpU.GetChildNdText(objUserRegDefElm, "name"))
			strValue = CheckKeyRef(strValue, strProperty)

			TranslateCurrentUserToWhere = ParseItem(strValue, False, "", strWhereIfUserRegd, "", False)

		Else
			'for a value not referring to the dp file
			'get last segment of the xDS path of this value
			strValue = Mid(strValue, 4)

			'get the dp path, needed for both sides -- not in .intf
			strValue = GetDadPathFor(strValue, strProperty, objUserRegDefElm)

			If strValue = "" Then Exit Function
			strValue = "/dp" & strValue

			TranslateCurrentUserToWhere = ParseItem(strValue, False, "", strWhereIfUserRegd, "", False)

		End If

	End Function

	Private Function ConvertRefsToDP( _
		ByRef strRef As String, _
		ByRef strNextArrayId As String, _
		Optional ByRef blnKeyRef As Boolean = False, _
		Optional ByVal strSrcDocNm As String = "", _
		Optional ByRef strInitDP As String = "") _
		As String

		'-- the return value of the ConvertRefsToDP is either empty string
		'-- or another one (dp-reference) according to the strRef value
		'-- the strNextArrayId contains "dad-path" value for RelationOut or
		'-- "foreign-dad-path" value for a XSource way
		ConvertRefsToDP = ""
		Dim objStartNode As IXMLDOMElement
		Dim objContentStructNodeElm As IXMLDOMElement
		Dim arrDotSepVars() As String
		Dim bytSequence As Short
		Dim strValue As String
		Dim strNextRef As String


		If strSrcDocNm = "" Then
			strSrcDocNm = mstrSrcDocNm
			objContentStructNodeElm = mobjSrcDocDefElm
		Else
			objContentStructNodeElm = mobjSrcDocDefElm.selectSingleNode(rXdU.XdsFinalDocRef & "[name='" & strSrcDocNm & "']")
			' An unknown document name returns "".
			If objContentStructNodeElm Is Nothing Then GoTo EndFunctionOnError
		End If


		ConvertRefsToDP = strInitDP

		arrDotSepVars = Split(strRef, "~jd")
		' References starting with "~a" are resolved from the document content. All others are
		' resolved relative to the select node element.
		If Left(strRef, 2) = "~a" Then
			objStartNode = objContentStructNodeElm.selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(Mid(arrDotSepVars(0), 4), False, False))
		Else
			objStartNode = mobjSelNdElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(Mid(arrDotSepVars(0), 4), False, False))
		End If

		'go through each variable that's separated by a dot
		For bytSequence = 0 To UBound(arrDotSepVars)

			If objStartNode Is Nothing Then
				ConvertRefsToDP = ""
				GoTo EndFunctionOnError
			End If

			'strValue is the variable name as in the .pdf file
			strValue = Mid(arrDotSepVars(bytSequence), 4)

			' author and initiator are followed only when another segment comes after them. The
			' path keeps the first 7 characters of dad-path plus a fixed suffix and continues in
			' the users-register document.
			If bytSequence < UBound(arrDotSepVars) And (strValue = "/x_common/author" Or strValue = "/x_common/initiator") Then
				strNextRef = Left(rpU.GetAttribute(objStartNode, "dad-path"), 7)
				Select Case strValue
					Case "/x_common/author"
						strNextRef = strNextRef & "/000001"
					Case "/x_common/initiator"
						strNextRef = strNextRef & "/000002"
				End Select
				objStartNode = objStartNode.selectSingleNode(rXdU.XdsFinalDocRef & "[users-register[.='true']]")
				If objStartNode Is Nothing Then
					ConvertRefsToDP = ""
					GoTo EndFunctionOnError
				End If

				objStartNode = objStartNode.selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(Mid(arrDotSepVars(bytSequence + 1), 4), False, False))
			Else

				'get their dad-path/foreign-dad-path, as em-child var-name="bbb"
				strNextArrayId = Right(rpU.GetAttribute(objStartNode, "foreign-dad-path"), 6)
				' Intermediate segments add their foreign-dad-path. Only the last segment adds
				' dad-path, or key-dad-path when blnKeyRef is set.
				strNextRef = rpU.GetAttribute(objStartNode, IIf(bytSequence = UBound(arrDotSepVars), IIf(blnKeyRef, "key-dad-path", "dad-path"), "foreign-dad-path"))
				If bytSequence < UBound(arrDotSepVars) Then
					objStartNode = objStartNode.selectSingleNode(rpU.GetAttribute(objStartNode, "xsource-way"))
					If objStartNode Is Nothing Then
						ConvertRefsToDP = ""
						GoTo EndFunctionOnError
					End If
					objStartNode = rXdU.GetOwnerDefNode(objStartNode, False)
					objStartNode = objStartNode.selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(Mid(arrDotSepVars(bytSequence + 1), 4), False, False))
				End If
			End If

			' Every piece after the first drops its leading 7 characters, so the shared prefix
			' appears only once. The first piece is trimmed too when strInitDP is given. For
			' example, "/000010/000020" followed by "/000030/000040" joins to
			' "/000010/000020/000040".
			If ConvertRefsToDP <> "" Then strNextRef = Mid(strNextRef, 8)
			ConvertRefsToDP = ConvertRefsToDP & strNextRef

		Next bytSequence

		' This is reached only when every segment resolved. Any missing node exits with "".
		ConvertRefsToDP = "/dp" & ConvertRefsToDP

EndFunctionOnError:

	End Function

	Private Function CheckKeyRef( _
		ByRef strDpRef As String, _
		ByRef strKeyNm As String, _
		Optional ByRef objSegmElm As IXMLDOMElement = Nothing _
		) As String

		Dim strCheckKeyRef As String

		strCheckKeyRef = strDpRef

		Select Case strKeyNm
			Case ""
				'-- string should not be modified
			Case "dkey"
				'-- this string is searching dad-path on the root level
				If objSegmElm Is Nothing Then
					objSegmElm = mobjSrcDocDefElm
				End If
				strCheckKeyRef = rpU.GetAttribute(rXdU.GetOwnerDefNode(objSegmElm, False), "pdk-dad-path")
			Case "skey"
				' The last segment is replaced by a letter plus the last 8 characters of the
				' input. For example, "/dp/x/abcdefgh" becomes "/dp/x/pabcdefgh".
				strCheckKeyRef = rpU.SubstrBeforeLast(strDpRef, "/") & "/p" & Right(strDpRef, 8)
			'-- fskey - cross-document key, changing of these elements
			'-- should be done stadalone according to the existing external subsys
			Case "fdkey"
				strCheckKeyRef = rpU.SubstrBeforeLast(strDpRef, "/") & "/f" & Right(strDpRef, 8)
			Case "fskey"
				'-- change dad-path for fskey by last parent in the chain dad-path
				'-- use same /s<dad-path> as key-dad-path
				'--- replace the last section of the dad-path by 's' + 8 chars of key-dad-path
				strCheckKeyRef = rpU.SubstrBeforeLast(strDpRef, "/") & "/s" & Right(strDpRef, 8)
		End Select

		' This test looks at the rewritten value, not the input string.
		If strKeyNm <> "" And Left(strCheckKeyRef, 4) <> "/dp/" Then
			strCheckKeyRef = "/dp" & strCheckKeyRef
		End If

		Return strCheckKeyRef

	End Function

	Private Function GetDadPathFor( _
		ByRef strRef As String, _
		ByRef strKeyName As String, _
		Optional ByRef objDocDefElm As IXMLDOMElement = Nothing) _
		As String

		Dim objNode As IXMLDOMElement

		GetDadPathFor = ""

		'-- object was not given by the caller
		If IsNothing(objDocDefElm) Then
			objDocDefElm = mobjSrcDocDefElm
		End If

		If objDocDefElm Is Nothing Then
			objDocDefElm = mobjSrcDocDefElm
		End If

		' strRef is ByRef, so the caller's variable receives the converted path. Paths already
		' containing "[" are left as they are.
		If InStr(1, strRef, "[") = 0 And (strRef <> "") Then strRef = rXdU.ConvertReferenceToXDSPath(strRef, False, False)

		' dkey reads from objDocDefElm and needs no strRef.
		If strKeyName = "dkey" Then
			GetDadPathFor = rpU.GetAttribute(objDocDefElm, "pdk-dad-path")

		ElseIf strRef = "" Then
			Exit Function
		Else
			objNode = objDocDefElm.selectSingleNode("content" & strRef)

			'-- object not found
			If objNode Is Nothing Then
				Exit Function
			End If

			Select Case strKeyName
				Case "skey"
					GetDadPathFor = rpU.GetAttribute(objNode, "psk-dad-path")
				Case "fdkey"
					GetDadPathFor = rpU.GetAttribute(objNode, "key-dad-path")
				Case "fskey"
					GetDadPathFor = rpU.GetAttribute(objNode, "key-dad-path")
					'-- add 's' to the key-dad-path
					GetDadPathFor = rpU.SubstrBeforeLast(GetDadPathFor, "/") & "/s" & Right(GetDadPathFor, 8)
				Case Else
					'-- load dad path for the field
					GetDadPathFor = rpU.GetAttribute(objNode, "dad-path")
			End Select
		End If

	End Function

End Class
