' Rewrites a '~'-separated expression token by token into its bound form, checking each reference
' against the XML definition tree reached from the matched segment. One function walks the tokens,
' and a few flags carry context from one token to the next. An in token sets the document for the
' next absolute reference, and a kw bound token feeds the next in. A brace group names the
' document for the following absolute reference, and jd tokens chain references into a join that
' is resolved segment by segment. Failures either fill the shared mobjError or return a marker
' text and record a stop reason on the segment. Option Compare Text makes the string comparisons
' and InStr calls here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class CblvCmpSpecFuns

	''' <summary>
	''' Returns the text built in strBoundInExpr when every token passes. After a jump to an error
	''' label it returns whatever strXPath held, so callers must check mobjError.Number. That number
	''' is 79 (NoExtAppDef), 102 (InversionWay), 190 (missing bound parameter) or 105 (missing
	''' reference in action context). Incomplete sources set no error and return a "Source Not
	''' Completed" marker. The caller sees changes to the ByRef arguments: strOwnerDocName and
	''' strContext get defaults, strValidParams may be wrapped in ';', and objInfluencedSegmElm
	''' defaults to objMatchSegm.
	''' </summary>
	Public Function CompleteXPathInExpression(ByRef strExpression As String, ByRef objMatchSegm As MSXML2.IXMLDOMElement, ByRef strAttribName As String, Optional ByVal strSourceDocName As String = "", Optional ByRef strInterfaceName As String = "", Optional ByRef strOwnerDocName As String = "", Optional ByRef strContext As String = "", Optional ByRef blnIsAreaCorect As Boolean = False, Optional ByRef strInfluenceAttrNm As String = "", Optional ByRef blnAllCompl As Boolean = False, Optional ByRef blnIntf As Boolean = False, Optional ByRef blnMakeLblList As Boolean = False, Optional ByRef blnReCheck As Boolean = False, Optional ByRef strValidParams As String = "", Optional ByRef objInfluencedSegmElm As MSXML2.IXMLDOMElement = Nothing) As String
		' blnFlag marks that an in token was just seen, so the next a token is resolved in the
		' source document instead of the owner. blnUserFilterBrokenBySpace marks a join chain in a
		' filter that must resolve in the users-register document.
		Dim blnFlag, blnUserFilterBrokenBySpace As Boolean
		Dim intServiceCount As Short
		Dim blnIsBoundVbl As Boolean
		Dim strXPath As String = ""
		Dim objDocDef2, objDocDefElem, objResSegm As MSXML2.IXMLDOMElement
		Dim objExtAppDef As MSXML2.IXMLDOMElement = Nothing
		Dim objSelectedMappApp As MSXML2.IXMLDOMElement
		Dim objMappAppElem As MSXML2.IXMLDOMElement = Nothing
		Dim objAbsElem As MSXML2.IXMLDOMElement
		Dim blnExtSegment As Boolean = False
		Dim blnIsAreaExist As Boolean = False
		' Holds the first self-named in token ('~in' plus its path), so later in tokens with no
		' source document repeat it.
		Dim strPrevXPath As String = ""
		Dim strIsVbleVlue, strObjXPath As String
		Dim arrSubstrAfterCond() As String
		Dim strUserGroup As String = ""
		Dim strFollowingKind, strPrevKind As String
		' Collects the tokens between an xl token and its closing xr; the whole text goes to
		' CheckBraceExpress.
		Dim strBoundOfNextKind As String = ""
		Dim strINParam As String = ""
		Dim strExtAppName As String = ""
		Dim strServDoc As String = ""
		Dim strTokenKind As String = ""
		Dim strMessage As String = ""
		Dim arrSplitByKeyWord() As String
		' The output being built: each handled token appends its bound text here, prefixed by '~'.
		Dim strBoundInExpr As String = ""
		Dim strSourceName, strDTypeWiKRff, strParamName, strServDocName, strKeyName As String
		Dim blnIsInCA As Boolean
		Dim pos As Long
		Dim intService, i As Short

		' Optional ByRef strings may arrive as Nothing; they are set to empty so the comparisons
		' below work.
		If IsNothing(strInfluenceAttrNm) Then strInfluenceAttrNm = ""

		If IsNothing(strSourceDocName) Then strSourceDocName = ""
		' The owner document name falls back to the one derived from the matched segment, both
		' when it is missing and when it is empty.
		If IsNothing(strOwnerDocName) Then strOwnerDocName = rXdU.GetOwnerDefName(objMatchSegm, "")
		If strOwnerDocName = "" Then strOwnerDocName = rXdU.GetOwnerDefName(objMatchSegm, "")
		If IsNothing(strInterfaceName) Then strInterfaceName = ""

		If IsNothing(blnIsAreaCorect) Then blnIsAreaCorect = False

		If IsNothing(strContext) Then strContext = ""
		' With no separate influenced element, influence attributes go on the matched segment
		' itself. With one, blnExtSegment makes plain relative element references store a path
		' relative to that element.
		If objInfluencedSegmElm Is Nothing Then
			objInfluencedSegmElm = objMatchSegm
		Else
			blnExtSegment = True
		End If

		' An 'app:doc' source name selects an external application: 'A:D' gives application 'A'
		' and document 'D'. Each is looked up under /XDS/External_Definitions, and either one
		' missing ends with error 79.
		If InStr(1, strSourceDocName, ":") > 0 Then
			strExtAppName = rpU.SubstrBefore(strSourceDocName, ":")
			strSourceDocName = rpU.SubstrAfter(strSourceDocName, ":")
			objExtAppDef = objMatchSegm.selectSingleNode("/XDS/External_Definitions/External_Application[@name='" & strExtAppName & "']")

			If strExtAppName = "" Or objExtAppDef Is Nothing Then
				strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 32, 10, 1, False, "", False)
				GoTo NoExtAppDef
			End If

			objExtAppDef = objExtAppDef.selectSingleNode("DocumentDef[name='" & strSourceDocName & "']")
			If strSourceDocName = "" Or objExtAppDef Is Nothing Then
				strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 32, 11, 1, False, "", False)
				GoTo NoExtAppDef
			End If

			' The mapping element is the matched segment itself, its parent for unmapped, pack or
			' join-mapp nodes, or else the element found by rXdU.GetMappToAppElem.
			Select Case objMatchSegm.nodeName
				Case "mapp-to-app"
					objMappAppElem = objMatchSegm
				Case "unmapped", "pack", "join-mapp"
					objMappAppElem = objMatchSegm.parentNode
				Case Else
					objMappAppElem = rXdU.GetMappToAppElem(objMatchSegm, "", strExtAppName, strSourceDocName, Nothing)
			End Select

		End If

		' With no caller context, internal expressions are checked as 'action' and external ones
		' keep an empty context. This decides later whether a missing reference raises error 105
		' or only sets a stop reason.
		If strContext = "" Then strContext = VB.IIf(strExtAppName = "", "action", "")

		' Element 0 is the text before the first '~' and is skipped: for '~in/d~a-/x' the loop
		' sees 'in/d' and then 'a-/x'. The body also moves i: jd tokens are skipped, brace
		' contents are consumed and a rewritten token is visited again.
		arrSplitByKeyWord = Split(strExpression, "~")

		For i = 1 To UBound(arrSplitByKeyWord)

			strPrevKind = strTokenKind

			strTokenKind = VB.Left(arrSplitByKeyWord(i), 2)

			strKeyName = ""

			' The first two characters are the token kind and the rest is its path or value, so
			' 'a-/x/y' gives kind 'a-' and path '/x/y'.
			strObjXPath = Mid(arrSplitByKeyWord(i), 3, Len(arrSplitByKeyWord(i)) - 2)

			' The kind of the token after the current one, used to look ahead for "jd" and for the
			' "a" that an in requires.
			strFollowingKind = VB.Left(rpU.GetArrItemText(arrSplitByKeyWord, i + 1), 2)

			' An in token names where the next absolute reference is looked up. Internally the
			' document comes, in order, from a preceding kw bound token (the 'of' word of the
			' owner's pseudo parameter), the first self-named in, the caller's source document, or
			' the token's own path.
			If strTokenKind = "in" Then

				blnFlag = True
				strINParam = ""

				If strExtAppName = "" Then

					' After kw bound the in path becomes '[bound]', and an empty 'of' value is
					' error 190.
					If blnIsBoundVbl = True Then
						strObjXPath = "[bound]"
						strINParam = Trim(rpU.GetWordValue(rXdU.GetOwnerDefParametr(objMatchSegm, "pseudo", ""), "of", False))
						If strINParam = "" Then
							strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 32, 12, 1, False, "", False)
							With mobjError
								.ClassName = "CblvCmpSpecFuns"
								.Description = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 1, 1, False, "", False) & strAttribName & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 1, 2, False, "", False) & vbNewLine & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 1, 3, False, "", False) & rXdU.GetSegmentWayInXDS(objMatchSegm)
								.ProcedureName = "CompleteXPathInExpression"
								.Number = 190
							End With
							GoTo Safety
						End If
						blnIsBoundVbl = False
					ElseIf strSourceDocName = "" And strObjXPath = "" And strPrevXPath = "" Then
						strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 2, 1, False, "", False)
						GoTo NoExtAppDef
					End If

					' An in must be followed by an a token, and in tokens are refused in
					' admin-filter expressions; both cases are error 79.
					If VB.Left(strFollowingKind, 1) <> "a" Then
						strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 3, 1, False, "", False)
						GoTo NoExtAppDef
					End If

					If strAttribName = "admin-filter" Then
						strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 4, 1, False, "", False)
						GoTo NoExtAppDef
					End If

					' With source document 'D' passed in, '~in/x' is written as '~inD' and '/x' is
					' ignored. With no source and no earlier in, '~in/x' is kept and '/x' becomes
					' the source document for the rest of the expression.
					If strINParam <> "" Then
						strBoundInExpr = strBoundInExpr & "~in[bound]"
						strIsVbleVlue = ""
					ElseIf strPrevXPath <> "" Then
						strBoundInExpr = strBoundInExpr & strPrevXPath
						strIsVbleVlue = ""
					ElseIf strSourceDocName <> "" Then
						strBoundInExpr = strBoundInExpr & "~in" & strSourceDocName
						strIsVbleVlue = ""
					Else
						strIsVbleVlue = "~in" & strObjXPath
						strBoundInExpr = strBoundInExpr & strIsVbleVlue
						strSourceDocName = strObjXPath
						strPrevXPath = strIsVbleVlue
					End If
				Else
					' For an external application the in token is copied as it is.
					strBoundInExpr = strBoundInExpr & "~in" & strObjXPath
				End If
				blnIsBoundVbl = False

			ElseIf Mid(strTokenKind, 2, 1) <> "-" And blnReCheck = False And (VB.Left(strTokenKind, 1) = "a" Or VB.Left(strTokenKind, 1) = "r") Then
				strBoundInExpr = strBoundInExpr & "~" & strTokenKind & strObjXPath
				blnFlag = False
				blnIsBoundVbl = False
				strUserGroup = ""
				strServDoc = ""
			Else

				' A pending join chain may only be continued by an a token, and only a or r tokens
				' may come before a jd.
				If VB.Left(strTokenKind, 1) <> "a" And strServDoc <> "" Then
					strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 5, 1, False, "", False)
					GoTo NoExtAppDef
				End If

				If (strFollowingKind = "jd") And VB.Left(strTokenKind, 1) <> "a" And VB.Left(strTokenKind, 1) <> "r" Then
					strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 6, 1, False, "", False)
					GoTo NoExtAppDef
				End If

				' Join chains collect an a or r token that is followed by jd, or any a or r token
				' while a chain is pending, into strServDoc. The jd is appended and skipped. The
				' chain is resolved once a token with no jd after it closes it. Interface checks
				' refuse joins.
				If (strServDoc <> "" Or (strFollowingKind = "jd")) And _
					(VB.Left(strTokenKind, 1) = "a" Or VB.Left(strTokenKind, 1) = "r") Then

					If blnIntf = True Then
						strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 7, 1, False, "", False)
						GoTo NoExtAppDef
					End If

					' Inside admin or source filters, the chain resolves in the users-register
					' document in two cases. One is when it starts right after the fncurrentuser
					' token and a bl token. The other is when the reference is /x_common/author or
					' /x_common/initiator.
					If strServDoc = "" And i > 2 And _
						(strAttribName = "admin-filter" Or strAttribName = "source-filter") Then _
						blnUserFilterBrokenBySpace = LCase(arrSplitByKeyWord(i - 2)) = "fncurrentuser" And arrSplitByKeyWord(i - 1) = "bl"

					If blnUserFilterBrokenBySpace = False And (strAttribName = "admin-filter" Or strAttribName = "source-filter") Then
						blnUserFilterBrokenBySpace = IIf(strObjXPath = "/x_common/author" Or strObjXPath = "/x_common/initiator", True, False)
					End If

					strServDoc = strServDoc & "~" & strTokenKind & strObjXPath
					blnIsBoundVbl = False
					If strFollowingKind = "jd" Then
						strServDoc = strServDoc & "~jd"
						i = i + 1
					Else
						' Each segment starts with '~' and its two-character kind, so Mid from 4
						' gives the path: '~r-/a~jd~a-/b' yields '/a' and then '/b'.
						arrSubstrAfterCond = Split(strServDoc, "~jd")

						If blnUserFilterBrokenBySpace = True Then
							' The translate call lower-cases the letters of TRUE and FALSE and
							' drops spaces, so users-register values such as 'True' or ' TRUE '
							' match 'true'.
							strServDocName = rpU.GetChildNdText(objMatchSegm.selectSingleNode(rXdU.XdsFinalDocRef & "[translate(users-register, 'TRUEFALS ', 'truefals')='true']"), "name")
							If strServDocName = "" Then
								strSourceName = "users-register"
								GoTo TellAboutAbsentRef
							Else
								blnIsInCA = True
							End If
						Else
							strServDocName = strOwnerDocName
							blnIsInCA = False
						End If

						' For the first segment, later rules override earlier ones: users-register
						' or owner, then the in source document, then a brace group document.
						' Every later segment is looked up in the document reached by the segment
						' before it.
						objAbsElem = objMatchSegm
						If blnFlag = True Then
							strServDocName = strSourceDocName
							blnIsInCA = True
						End If

						If strUserGroup <> "" Then
							strServDocName = strUserGroup
							blnIsInCA = True
						End If

						strUserGroup = ""

						For intService = 0 To UBound(arrSubstrAfterCond)
							' A leading relative segment is found directly from its XDS path, must
							' carry xsource-way, and is appended as written. Other segments go
							' through CheckOneAbsRef. Every segment but the last may be an area;
							' the last uses the caller's flag.
							If intService = 0 And Mid(strServDoc, 2, 1) = "r" Then
								strSourceName = Mid(arrSubstrAfterCond(intService), 4)
								objResSegm = objMatchSegm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(strSourceName, False, False))

								If objResSegm Is Nothing Then GoTo TellNoAbsRef
								strXPath = rpU.GetAttribute(objResSegm, "xsource-way")
								If strXPath = "" Then GoTo TellAboutAbsentRef
								strXPath = rXdU.GetSegmentWayInXDS(objResSegm)
								strBoundInExpr = strBoundInExpr & arrSubstrAfterCond(intService)
							Else
								strXPath = CheckOneAbsRef(Mid(arrSubstrAfterCond(intService), 4), strBoundInExpr, objAbsElem, strServDocName, strAttribName, blnIntf, IIf(UBound(arrSubstrAfterCond) = intService, blnIsAreaCorect, True), blnAllCompl, strContext, strInfluenceAttrNm, blnIsInCA, blnMakeLblList, objInfluencedSegmElm)
								' Errors raised by helpers stay in mobjError and end the function
								' at once.
								If mobjError.Number <> 0 Then GoTo Safety
							End If

							' '~jd' is written between resolved segments and never after the last
							' one.
							If intService < UBound(arrSubstrAfterCond) Then strBoundInExpr = strBoundInExpr & "~jd"

							' Sets where the next segment is looked up. Author and initiator
							' switch to the content of the users-register document; anything else
							' switches to the element at the resolved path and the document named
							' by its xsource-way.
							Select Case Mid(arrSubstrAfterCond(intService), 4)
								Case "/x_common/author", "/x_common/initiator"
									objAbsElem = objMatchSegm.selectSingleNode(rXdU.XdsFinalDocRef & "[translate(users-register, 'TRUEFALS ', 'truefals')='true']")
									strServDocName = rpU.GetChildNdText(objAbsElem, "name")
									If strServDocName = "" Then
										strSourceName = "users-register"
										GoTo TellAboutAbsentRef
									End If
									objAbsElem = objAbsElem.selectSingleNode("content")
								Case Else
									objAbsElem = objMatchSegm.selectSingleNode(strXPath)
									strServDocName = rXdU.GetDocumentNameFromXDSPath(rpU.GetAttribute(objAbsElem, "xsource-way"))
							End Select
							blnIsInCA = True
						Next intService
						blnFlag = False
						blnIsBoundVbl = False
						blnUserFilterBrokenBySpace = False
						strUserGroup = ""
						strServDoc = ""
					End If
				ElseIf VB.Left(strTokenKind, 1) = "a" And strUserGroup <> "" Then
					strXPath = CheckOneAbsRef(strObjXPath, strBoundInExpr, objMatchSegm, strUserGroup, strAttribName, blnIntf, blnIsAreaCorect, blnAllCompl, strContext, strInfluenceAttrNm, True, blnMakeLblList, objInfluencedSegmElm)
					If mobjError.Number <> 0 Then GoTo Safety
					strUserGroup = ""
					blnFlag = False
					blnIsBoundVbl = False
					strUserGroup = ""
					strServDoc = ""
				ElseIf VB.Left(strTokenKind, 1) = "r" And blnFlag = True And strExtAppName <> "" Then
					arrSplitByKeyWord(i) = "a-" & strContext & "/" & strObjXPath
					blnIsBoundVbl = False
					i = i - 1
				ElseIf VB.Left(strTokenKind, 1) = "a" And blnFlag = True Then
					' The lookup document is the brace group, else the bound 'of' parameter, else
					' the source document.
					If strExtAppName = "" Then
						strXPath = CheckOneAbsRef(strObjXPath, strBoundInExpr, objMatchSegm, VB.IIf(strUserGroup = "", VB.IIf(strINParam = "", strSourceDocName, strINParam), strUserGroup), strAttribName, blnIntf, blnIsAreaCorect, blnAllCompl, strContext, strInfluenceAttrNm, True, blnMakeLblList, objInfluencedSegmElm)
						If mobjError.Number <> 0 Then GoTo Safety
					Else
						' The path is found in the external mapping and turned into its reference
						' in the external document. An area needs blnIsAreaCorect and is written
						' as '~aa'. An element is written as '~a' plus its data type. Any other
						' node is error 79.
						objSelectedMappApp = rXdU.SelectExternalSegment(strObjXPath, objExtAppDef, objMappAppElem, Nothing)
						If objSelectedMappApp Is Nothing Then
							strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 8, 1, False, "", False) & strObjXPath & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 8, 2, False, "", False) & strSourceDocName & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 8, 3, False, "", False) & strExtAppName & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 8, 4, False, "", False)
							GoTo NoExtAppDef
						End If
						strObjXPath = rXdU.GetSegmentReferenceInExtDoc(objSelectedMappApp, objMappAppElem)
						If strObjXPath = "" Then
							strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 9, 1, False, "", False) & strObjXPath & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 9, 2, False, "", False) & strSourceDocName & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 9, 3, False, "", False) & strExtAppName & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 9, 4, False, "", False)
							GoTo NoExtAppDef
						End If
						Select Case objSelectedMappApp.nodeName
							Case "area"
								If blnIsAreaCorect = False Then
									strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 10, 1, False, "", False) & strObjXPath & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 10, 2, False, "", False)
									GoTo NoExtAppDef
								End If
								strBoundInExpr = strBoundInExpr & "~aa" & strObjXPath
							Case "element"
								strBoundInExpr = strBoundInExpr & "~a" & TryToGetDType(objSelectedMappApp, True) & strObjXPath
							Case Else
								strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 11, 1, False, "", False) & strObjXPath & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 11, 2, False, "", False) & strSourceDocName & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 11, 3, False, "", False) & strExtAppName & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 11, 4, False, "", False) & objSelectedMappApp.nodeName
								GoTo NoExtAppDef
						End Select
					End If
					blnFlag = False
					blnIsBoundVbl = False
					strUserGroup = ""
					strServDoc = ""
				ElseIf VB.Left(strTokenKind, 1) = "a" And strInterfaceName <> "" Then
					strSourceName = strOwnerDocName & "(services)" & strInterfaceName
					If IsItKeyRef(strObjXPath, blnIsAreaCorect) Then strKeyName = rpU.SubstrAfterLast(strObjXPath, "/@")
					If mobjError.Number <> 0 Then GoTo Safety
					objDocDefElem = GetDocDefForXPathChk(objMatchSegm, strOwnerDocName, "/services/area[@name='" & strInterfaceName & "']" & rXdU.ConvertSimpRefToXDSPath(RemoveKeyName(strObjXPath), False))

					If objDocDefElem Is Nothing Then GoTo TellNoAbsRef

					If WasSegmentCompleted(objDocDefElem, blnAllCompl) = False Then
						If CompleteService(GetDocDefForXPathChk(objMatchSegm, strOwnerDocName, "/services/area[@name='" & strInterfaceName & "']"), True) = False Then GoTo Safety
					End If

					objResSegm = GetDocDefForXPathChk(objMatchSegm, strOwnerDocName, "/content" & objDocDefElem.getAttribute("xtake-from-way"))

					If objResSegm Is Nothing Then
						strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 33, 12, 1, False, "", False) & strInterfaceName & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 12, 2, False, "", False) & RemoveKeyName(strObjXPath) & RpTransfer.rpLang("CblvCmpSpecFuns", 33, 12, 3, False, "", False) & vbNewLine & objDocDefElem.getAttribute("take-from")
						GoTo NoExtAppDef
					End If

					Call AddFKeyCheckMark(objResSegm, strKeyName, strAttribName, strObjXPath)
					' An area is accepted only when the caller allows areas or a key is named;
					' otherwise it is error 102.
					If objResSegm.nodeName = "area" And blnIsAreaCorect = False And strKeyName = "" Then GoTo InversionWay

					If objResSegm.nodeName = "area" Then
						strBoundInExpr = strBoundInExpr & GetResultRef(rXdU.ConvertXDSPathToReference(objDocDefElem.getAttribute("xtake-from-way")), strKeyName, "", False)
					ElseIf objResSegm.nodeName = "element" Then
						strBoundInExpr = strBoundInExpr & GetResultRef(rXdU.ConvertXDSPathToReference(objDocDefElem.getAttribute("xtake-from-way")), strKeyName, TryToGetDType(objResSegm, True), False)
						' Influence attributes and labels are recorded only for elements, and key
						' references set no influence attribute.
						If strKeyName = "" Then SetInfluanceAttribute(strInfluenceAttrNm, objInfluencedSegmElm, objResSegm, "")
						If blnMakeLblList = True Then AddElemLbl(objResSegm, False)
					Else
						GoTo InversionWay
					End If

					blnFlag = False
					blnIsBoundVbl = False
					strUserGroup = ""
					strServDoc = ""
				ElseIf VB.Left(strTokenKind, 1) = "a" And strContext = "service" Then
					strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 1, 1, False, "", False) & strOwnerDocName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 1, 2, False, "", False) & strAttribName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 1, 3, False, "", False) & strObjXPath & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 1, 4, False, "", False) & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 1, 5, False, "", False) & vbNewLine & rXdU.GetSegmentWayInXDS(objMatchSegm)
					GoTo NoExtAppDef
				ElseIf VB.Left(strTokenKind, 1) = "a" Then

					If IsItKeyRef(strObjXPath, blnIsAreaCorect) Then strKeyName = rpU.SubstrAfterLast(strObjXPath, "/@")
					If mobjError.Number <> 0 Then GoTo Safety

					strServDocName = strOwnerDocName
					' A filter reference right after fncurrentuser and bl is swapped for the
					' users-register document's services mapping. Its xtake-from-way is turned
					' back into a reference, and '/@key' is added again.
					If i > 2 And (strAttribName = "admin-filter" Or strAttribName = "source-filter") Then
						If LCase(arrSplitByKeyWord(i - 2)) = "fncurrentuser" And arrSplitByKeyWord(i - 1) = "bl" Then
							strServDocName = rpU.GetChildNdText(objMatchSegm.selectSingleNode(rXdU.XdsFinalDocRef & "[translate(users-register, 'TRUEFALS ', 'truefals')='true']"), "name")
							If strServDocName = "" Then
								strSourceName = "users-register"
								GoTo TellAboutAbsentRef
							End If
							objDocDefElem = GetDocDefForXPathChk(objMatchSegm, strServDocName, "/services" & rXdU.ConvertSimpRefToXDSPath(RemoveKeyName(strObjXPath), False))
							strSourceName = strServDocName & "(services)" & strObjXPath
							If objDocDefElem Is Nothing Then GoTo TellNoAbsRef
							If WasSegmentCompleted(objDocDefElem, blnAllCompl) = False Then GoTo TellAboutAbsentRef
							strObjXPath = rXdU.ConvertXDSPathToReference(objDocDefElem.getAttribute("xtake-from-way")) & IIf(strKeyName = "", "", "/@" & strKeyName)
						End If
					End If
					' Areas are accepted when the caller allows them, or when the reference is the
					' first argument of a function whose first argument is a segment nodeset,
					' judged from the two tokens before it.
					blnIsAreaExist = blnIsAreaCorect
					If i > 1 Then
						If rpU.StartsWith(arrSplitByKeyWord(i - 2), "fn") And arrSplitByKeyWord(i - 1) = "bl" Then _
							blnIsAreaExist = rpU.GetFunctionArgProperty(Mid(arrSplitByKeyWord(i - 2), 3), 1, "type") = "nodeset" And rpU.GetFunctionArgProperty(Mid(arrSplitByKeyWord(i - 2), 3), 1, "node-type") = "segment"
					End If
					strXPath = CheckOneAbsRef(strObjXPath, strBoundInExpr, objMatchSegm, strServDocName, strAttribName, blnIntf, blnIsAreaExist, blnAllCompl, strContext, strInfluenceAttrNm, False, blnMakeLblList, objInfluencedSegmElm)
					If mobjError.Number <> 0 Then GoTo Safety
					blnFlag = False
					blnIsBoundVbl = False
					strUserGroup = ""
					strServDoc = ""
				ElseIf VB.Left(strTokenKind, 1) = "r" And blnFlag = True Then
					strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 2, 1, False, "", False) & strOwnerDocName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 2, 2, False, "", False) & strAttribName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 2, 3, False, "", False) & strObjXPath & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 2, 4, False, "", False) & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 2, 5, False, "", False) & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 2, 6, False, "", False) & vbNewLine & rXdU.GetSegmentWayInXDS(objMatchSegm)
					GoTo NoExtAppDef
				ElseIf VB.Left(strTokenKind, 1) = "r" And strInterfaceName <> "" Then
					strSourceName = strObjXPath
					If IsItKeyRef(strObjXPath, blnIsAreaCorect) Then strKeyName = rpU.SubstrAfterLast(strObjXPath, "/@")
					If mobjError.Number <> 0 Then GoTo Safety
					objDocDefElem = objMatchSegm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(RemoveKeyName(strObjXPath), False, False))

					If objDocDefElem Is Nothing Then GoTo TellNoAbsRef

					If WasSegmentCompleted(objDocDefElem, blnAllCompl) = False Then
						objDocDef2 = GetDocDefForXPathChk(objMatchSegm, strOwnerDocName, "/services/area[@name='" & strInterfaceName & "']")
						If objDocDef2 Is Nothing Then
							strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 3, 1, False, "", False) & strInterfaceName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 3, 2, False, "", False) & strOwnerDocName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 3, 3, False, "", False) & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 3, 4, False, "", False)
							GoTo NoExtAppDef
						Else
							If CompleteService(objDocDef2, True) = False Then GoTo Safety
						End If
					End If

					objResSegm = GetDocDefForXPathChk(objMatchSegm, strOwnerDocName, "/content" & objDocDefElem.getAttribute("xtake-from-way"))

					If objResSegm Is Nothing Then
						strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 4, 1, False, "", False) & strInterfaceName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 4, 2, False, "", False) & strObjXPath & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 4, 3, False, "", False) & vbNewLine & objDocDefElem.getAttribute("take-from")
						GoTo NoExtAppDef
					Else
						Call AddFKeyCheckMark(objResSegm, strKeyName, strAttribName, strObjXPath)
						If objResSegm.nodeName = "area" And blnIsAreaCorect = False And strKeyName = "" Then GoTo InversionWay

						If objResSegm.nodeName = "area" Then
							strBoundInExpr = strBoundInExpr & GetResultRef(rXdU.ConvertXDSPathToReference(objDocDefElem.getAttribute("xtake-from-way")), strKeyName, "", False)
						ElseIf objResSegm.nodeName = "element" Then
							strBoundInExpr = strBoundInExpr & GetResultRef(rXdU.ConvertXDSPathToReference(objDocDefElem.getAttribute("xtake-from-way")), strKeyName, TryToGetDType(objResSegm, True), False)
							If strKeyName = "" Then SetInfluanceAttribute(strInfluenceAttrNm, objInfluencedSegmElm, objResSegm, "")
							If blnMakeLblList = True Then AddElemLbl(objResSegm, False)
						Else
							GoTo InversionWay
						End If
					End If

					blnFlag = False
					blnIsBoundVbl = False
					strUserGroup = ""
					strServDoc = ""
				ElseIf VB.Left(strTokenKind, 1) = "r" And strContext = "service" Then
					strSourceName = strObjXPath
					If IsItKeyRef(strObjXPath, blnIsAreaCorect) Then strKeyName = rpU.SubstrAfterLast(strObjXPath, "/@")

					If mobjError.Number <> 0 Then GoTo Safety
					objDocDefElem = objMatchSegm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(RemoveKeyName(strObjXPath), False, False))

					If WasSegmentCompleted(objDocDefElem, blnAllCompl) = False Then GoTo TellAboutAbsentRef
					strSourceName = strSourceName & " > take-from > " & objDocDefElem.getAttribute("xtake-from-way")
					objResSegm = GetDocDefForXPathChk(objDocDefElem, strOwnerDocName, "/content" & objDocDefElem.getAttribute("xtake-from-way"))
					If WasSegmentCompleted(objResSegm, blnAllCompl) = False Then GoTo TellAboutAbsentRef
					Call AddFKeyCheckMark(objResSegm, strKeyName, strAttribName, strObjXPath)
					If objResSegm.nodeName = "area" And blnIsAreaCorect = False And strKeyName = "" Then GoTo InversionWay

					If objResSegm.nodeName = "area" Then
						strBoundInExpr = strBoundInExpr & GetResultRef(RemoveKeyName(strObjXPath), strKeyName, "", True)
					ElseIf objResSegm.nodeName = "element" Then
						strBoundInExpr = strBoundInExpr & GetResultRef(RemoveKeyName(strObjXPath), strKeyName, TryToGetDType(objResSegm, True), True)
						If strKeyName = "" Then Call SetInfluanceAttribute(strInfluenceAttrNm, objInfluencedSegmElm, objResSegm, strObjXPath)
						If blnMakeLblList = True Then AddElemLbl(objResSegm, False)
					Else
						GoTo InversionWay
					End If

					blnFlag = False
					blnIsBoundVbl = False
					strUserGroup = ""
					strServDoc = ""
				ElseIf VB.Left(strTokenKind, 1) = "r" Then
					strSourceName = strObjXPath
					If IsItKeyRef(strObjXPath, blnIsAreaCorect) Then strKeyName = rpU.SubstrAfterLast(strObjXPath, "/@")
					If mobjError.Number <> 0 Then GoTo Safety
					objResSegm = objMatchSegm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(RemoveKeyName(strObjXPath), False, False))
					If objResSegm Is Nothing Then GoTo TellNoAbsRef
					Call AddFKeyCheckMark(objResSegm, strKeyName, strAttribName, strObjXPath)
					If objResSegm.nodeName = "area" And blnIsAreaCorect = False And strKeyName = "" Then

						blnIsAreaExist = False
						If i > 1 Then
							If rpU.StartsWith(arrSplitByKeyWord(i - 2), "fn") And arrSplitByKeyWord(i - 1) = "bl" Then _
								blnIsAreaExist = rpU.GetFunctionArgProperty(Mid(arrSplitByKeyWord(i - 2), 3), 1, "type") = "nodeset" And rpU.GetFunctionArgProperty(Mid(arrSplitByKeyWord(i - 2), 3), 1, "node-type") = "segment"
						End If
						If blnIsAreaExist = True Then
							strBoundInExpr = strBoundInExpr & GetResultRef(RemoveKeyName(strObjXPath), strKeyName, "", True)
						Else
							GoTo InversionWay
						End If

					ElseIf objResSegm.nodeName = "area" Then
						strBoundInExpr = strBoundInExpr & GetResultRef(RemoveKeyName(strObjXPath), strKeyName, "", True)
					ElseIf objResSegm.nodeName = "element" Then
						strDTypeWiKRff = TryToGetDType(objResSegm, False)
						If strDTypeWiKRff = "" Then
							GoTo TellAboutAbsentRef
						Else
							strBoundInExpr = strBoundInExpr & GetResultRef(RemoveKeyName(strObjXPath), strKeyName, VariableType(strDTypeWiKRff, False, False), True)
							' The '.' self reference and key references set no influence
							' attribute.
							If strObjXPath <> "." And strKeyName = "" Then
								If blnExtSegment Then
									Call SetInfluanceAttribute(strInfluenceAttrNm, objInfluencedSegmElm, objResSegm, rXdU.GetRelRefBetween(objInfluencedSegmElm, objResSegm, "", ""))
								Else
									Call SetInfluanceAttribute(strInfluenceAttrNm, objInfluencedSegmElm, objResSegm, strObjXPath)
								End If
							End If
							If blnMakeLblList = True Then AddElemLbl(objResSegm, False)
						End If
					Else
						GoTo InversionWay
					End If

					blnFlag = False
					blnIsBoundVbl = False
					strUserGroup = ""
					strServDoc = ""
				ElseIf VB.Left(strTokenKind, 2) = "xl" Then
					If blnIntf = True Then
						strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 5, 1, False, "", False)
						GoTo NoExtAppDef
					End If

					intServiceCount = intServiceCount + 1
					While intServiceCount > 0 And i < UBound(arrSplitByKeyWord)
						i = i + 1
						If VB.Left(arrSplitByKeyWord(i), 2) = "xl" Then
							strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 6, 1, False, "", False)
							GoTo NoExtAppDef
						ElseIf VB.Left(arrSplitByKeyWord(i), 2) = "xr" Then
							intServiceCount = intServiceCount - 1
							If intServiceCount > 0 Then strBoundOfNextKind = "~xr"
						Else
							strBoundOfNextKind = strBoundOfNextKind & "~" & arrSplitByKeyWord(i)
						End If
					End While

					' The group is checked in the source document, or in the owner when there is
					' none. The document for the next token is taken from the result, and that
					' next token must be an a token.
					strXPath = CheckBraceExpress(strBoundOfNextKind, objMatchSegm, IIf(strSourceDocName <> "", strSourceDocName, strOwnerDocName), strAttribName, strContext, blnIntf, blnAllCompl, strInfluenceAttrNm, blnMakeLblList)

					If mobjError.Number <> 0 Then GoTo Safety
					strUserGroup = Mid(rpU.SubstrBetween(strXPath, "~"), 3)

					If VB.Left(rpU.GetArrItemText(arrSplitByKeyWord, i + 1), 1) <> "a" Then
						strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 7, 1, False, "", False) & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 7, 2, False, "", False)
						GoTo NoExtAppDef
					End If

					' The group is written back as '~xl', its result and '~xr'. strUserGroup stays
					' set for the following a token.
					strBoundInExpr = strBoundInExpr & "~xl" & strXPath & "~xr"
					strServDoc = ""
					strBoundOfNextKind = ""
					blnIsBoundVbl = False
				ElseIf VB.Left(strTokenKind, 1) = "$" Then
					' A '$-' token is an unbound parameter. With a list, the parameter must appear
					' as ':name;' and its type letter is read from there. For 's:city;n:count',
					' the list is wrapped to ';s:city;n:count;', ':count;' is found, the text up
					' to it ends in ';n:', and '~$ncount' is written.
					strParamName = Mid(arrSplitByKeyWord(i), 3, Len(arrSplitByKeyWord(i)) - 1)
					If strTokenKind = "$-" Then
						If strValidParams <> "" Then
							If Left(strValidParams, 1) <> ";" Then strValidParams = ";" & strValidParams & ";"
							pos = InStr(1, strValidParams, ":" & strParamName & ";")
							If pos <= 0 Then
								strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 8, 1, False, "", False) & strParamName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 8, 2, False, "", False)
								GoTo NoExtAppDef
							Else
								strBoundInExpr = strBoundInExpr & "~$" & Left(rpU.SubstrAfterLast(Left(strValidParams, pos), ";"), 1) & strParamName
							End If
						Else
							' With no list, the name's first letter must be one of s, n, c, d, t
							' or b.
							Select Case Left(strParamName, 1)
								Case "s", "n", "c", "d", "t", "b"
									strBoundInExpr = strBoundInExpr & "~$" & strParamName
								Case Else
									strMessage = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 9, 1, False, "", False) & strParamName & "'."
									GoTo NoExtAppDef
							End Select
						End If
					Else
						' Parameters that are already bound are copied unchanged.
						strBoundInExpr = strBoundInExpr & "~" & arrSplitByKeyWord(i)
					End If
					blnFlag = False
					blnIsBoundVbl = False
					strUserGroup = ""
					strServDoc = ""
				ElseIf (strTokenKind = "kw" And strObjXPath = "bound") Then
					blnIsBoundVbl = True
				Else
					' Any other token is copied unchanged and clears the pending state.
					strBoundInExpr = strBoundInExpr & "~" & arrSplitByKeyWord(i)
					blnFlag = False
					blnIsBoundVbl = False
					strUserGroup = ""
					strServDoc = ""
				End If
			End If
		Next i

		' Reached only when all tokens pass, so the built expression is returned.
		strXPath = strBoundInExpr

		GoTo Safety
' Validation failures end as error 79, with the attribute name, the collected message and, when
' the segment is known, its XDS path.
NoExtAppDef:
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 10, 1, False, "", False) & strAttribName & "." & vbNewLine & strMessage
			If Not objMatchSegm Is Nothing Then .Description = .Description & vbNewLine & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 11, 1, False, "", False) & rXdU.GetSegmentWayInXDS(objMatchSegm)
			.ProcedureName = "CompleteXPathInExpression"
			.Number = 79
		End With
		GoTo Safety
' Areas found where an element or key was required end here as error 102.
InversionWay:
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = RpTransfer.rpLang("CblvCmpSpecFuns", 34, 12, 1, False, "", False) & strAttribName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 12, 2, False, "", False) & vbNewLine & strMessage
			.ProcedureName = "CompleteXPathInExpression"
			.Number = 102
		End With
		GoTo Safety
' An incomplete source is not an error: the marker text is returned, and outside action context a
' stop reason is stored on the segment.
TellAboutAbsentRef:
		strXPath = "Source Not Completed " & strSourceName
		If strContext <> "action" Then rXdU.SetStopReason(objMatchSegm, RpTransfer.rpLang("CblvCmpSpecFuns", 34, 13, 1, False, "", False) & strAttribName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 13, 2, False, "", False) & strSourceName & RpTransfer.rpLang("CblvCmpSpecFuns", 34, 13, 3, False, "", False), False, False, False)
		GoTo Safety
TellNoAbsRef:
		' A missing reference only sets the marker and stop reason outside action context; in
		' action context it is error 105.
		If strContext <> "action" Then
			strXPath = "Source Not Completed " & strSourceName
			rXdU.SetStopReason(objMatchSegm, RpTransfer.rpLang("CblvCmpSpecFuns", 35, 2, 1, False, "", False) & strAttribName & RpTransfer.rpLang("CblvCmpSpecFuns", 35, 2, 2, False, "", False) & RpTransfer.rpLang("CblvCmpSpecFuns", 35, 2, 3, False, "", False) & strSourceName & RpTransfer.rpLang("CblvCmpSpecFuns", 35, 2, 4, False, "", False), False, False, False)
		Else
			With mobjError
				.ClassName = "CblvCmpSpecFuns"
				.Description = RpTransfer.rpLang("CblvCmpSpecFuns", 35, 1, 1, False, "", False) & strAttribName & RpTransfer.rpLang("CblvCmpSpecFuns", 35, 1, 2, False, "", False) & IIf(strContext = "action", "action/check", strContext) & RpTransfer.rpLang("CblvCmpSpecFuns", 35, 1, 3, False, "", False) & strOwnerDocName & IIf(objMatchSegm Is Nothing, "", vbNewLine & RpTransfer.rpLang("CblvCmpSpecFuns", 35, 1, 4, False, "", False) & rXdU.GetSegmentWayInXDS(objMatchSegm))
				.Number = 105
				.ProcedureName = "CompleteXPathInExpression"
			End With
			GoTo Safety
		End If
' Every path ends here and returns strXPath.
Safety:
		CompleteXPathInExpression = strXPath
	End Function

End Class
