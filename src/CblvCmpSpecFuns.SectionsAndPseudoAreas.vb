' Builds, checks and normalizes the section, tool-level and pseudo-behaviour attribute strings
' that segment elements carry, and assigns pseudo-subarea numbers to elements in an MSXML
' document. Section strings are ";"-separated "name:levels" entries. CreateStrSection normalizes
' one such string, widens it with derived sections and parent sections, and filters it by the
' source and view settings. GetUniqSections merges duplicate names by combining their levels, both
' during that work and at the end. Errors are not raised as exceptions; each function sets Number,
' Description and ProcedureName on the shared mobjError and returns early, and callers check
' mobjError.Number or a fallback return value. Option Compare Text makes the string equality
' tests, Select Case and the default InStr comparisons case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports MSXML2
Partial Friend Class CblvCmpSpecFuns
	
	''' <summary>
	''' Returns the final section list. The result is "" when the list ends up empty or error 141 is
	''' recorded, and the untouched input when GetUniqSections returns Nothing. The order is:
	''' normalize the input, pre-merge parent and source sections for foreign segments whose secrecy
	''' level changed, and fall back to the parent list when empty. Otherwise it adds edit levels,
	''' derived sections and, unless disable-inherit is present, parent sections. It then filters by
	''' the foreign source and view source and dedupes.
	''' </summary>
	Public Function CreateStrSection(ByRef strParentsAttribute As String, ByVal strSegmentAttribute As String, ByRef strInitValue As String, ByVal strSegmSecrLevAttr As String, Optional ByVal strSourceAttribute As String = "", Optional ByRef strSourceSecrecyLev As String = "", Optional ByRef strSourceMechanism As String = "", Optional ByRef blnDocSection As Boolean = False, Optional ByRef strOrigSegmSecrLevAttr As String = "", Optional ByRef strParentSecLev As String = "", Optional ByVal strViewSrcAtt As String = "", Optional ByRef strViewSrcSecLev As String = "") As String
		' #U0 PUBLIC_DOC CreateStrSection
		
		
		' #U3 PUBLIC_DOC strSegmentAttribute - view source att
		' #U3 PUBLIC_DOC strSourceAttribute - view source att
		
		
		Dim strNewSegmentAttr As String
		Dim strOldSegmentAttr As String
		Dim arrNewSections() As String
		Dim j As Integer
		Dim k As Integer
		Dim strSectName As String
		Dim arrMinLevelCont() As String
		Dim blnAllChildren As Boolean
		
		' The raw value is kept so error paths can hand it back unchanged.
		strOldSegmentAttr = strSegmentAttribute
		CreateStrSection = ""
		
		If rpU.StartsWith(strSegmentAttribute, "***") Then strSegmentAttribute = rpU.SubstrAfter(strSegmentAttribute, "***")
		If IsNothing(strSourceAttribute) Then strSourceAttribute = ""
		' A missing, blank or "count" mechanism means "own", and so does any mechanism when there
		' is no source attribute; only "foreign" enables the source-based steps below.
		If IsNothing(strSourceMechanism) Then strSourceMechanism = "own"
		If Trim(strSourceMechanism) = "" Then strSourceMechanism = "own"
		If Trim(strSourceMechanism) = "count" Then strSourceMechanism = "own"
		strSegmentAttribute = Trim(strSegmentAttribute)
		If VB.Right(strSegmentAttribute, 1) = ";" Then strSegmentAttribute = VB.Left(strSegmentAttribute, Len(strSegmentAttribute) - 1)
		
		If strSourceAttribute = "" Then strSourceMechanism = "own"
		
		If strSegmentAttribute = "" And blnDocSection Then strSegmentAttribute = strInitValue
		
		' The spaced, pre-merge text is kept only for the error 141 message.
		strNewSegmentAttr = strSegmentAttribute
		strSegmentAttribute = Replace(strSegmentAttribute, " ", "")
		If strSegmentAttribute = "" Then blnAllChildren = True
		' For a foreign segment whose secrecy level differs from the original, parent sections are
		' merged first with no level, then source sections with the original level.
		If strSourceMechanism = "foreign" And strOrigSegmSecrLevAttr <> "" Then
			If strOrigSegmSecrLevAttr <> strSegmSecrLevAttr Then
				strSegmentAttribute = AddSectionsFrom(strParentsAttribute, strSegmentAttribute, "")
				strSegmentAttribute = AddSectionsFrom(strSourceAttribute, strSegmentAttribute, strOrigSegmSecrLevAttr) ' ..16
			End If
		End If
		' An empty list takes the parent's list as is, skipping edit levels and derivation.
		If strSegmentAttribute = "" Then
			strSegmentAttribute = strParentsAttribute
		Else
			
			strSegmentAttribute = AddEditLevelToSections(strSegmentAttribute, strSegmSecrLevAttr)

            ' #U2 RADICAL_CHANGE 1.04
            If InStr(1, strSegmentAttribute, "disable-inherit", Compare:=vbTextCompare) > 0 Then strSegmentAttribute = Replace(strSegmentAttribute, "disable-inherit", "___di___", Compare:=vbTextCompare) 'v. 8.44

            ' GetUniqSections returns Nothing only after recording an error, so the original
            ' attribute is returned in that case.
            arrNewSections = GetUniqSections(strSegmentAttribute)
			If arrNewSections Is Nothing Then
				CreateStrSection = strOldSegmentAttr
				Exit Function
			End If
			' The leading ";" lets every entry, including the first, be found by searching for
			' ";name:".
			strSegmentAttribute = ";" & strSegmentAttribute ' v. 9.00
			For j = 0 To UBound(arrNewSections)
				strSectName = rpU.SubstrBefore(arrNewSections(j), ":")
				' Each unique section's derived sections are appended with that section's levels
				' unless a same-named entry exists. For example, if "A:1;B:2" has A deriving
				' "C;D", the string becomes ";A:1;B:2;C:1;D:1".
				arrMinLevelCont = rpU.SplitVB6(rpCompleting.GetSectionsDerivedFrom(strSectName), ";")
				For k = 0 To UBound(arrMinLevelCont)
					If InStr(strSegmentAttribute, ";" & arrMinLevelCont(k) & ":", Compare:=vbTextCompare) < 1 Then
						strSegmentAttribute = strSegmentAttribute & ";" & arrMinLevelCont(k) & ":" & rpU.SubstrAfter(arrNewSections(j), ":")
					End If
				Next
			Next
			strSegmentAttribute = VB.Mid(strSegmentAttribute, 2)
			' Parent sections are inherited only when the disable-inherit marker is absent.
			If InStr(1, strSegmentAttribute, "___di___", Compare:=vbTextCompare) <= 0 And strParentsAttribute <> "" Then
				strSegmentAttribute = AddSectionsFrom(strParentsAttribute, strSegmentAttribute, "")
			End If
			' An empty result here records error 141 quoting the spaced input, and the function
			' returns "".
			If strSegmentAttribute = "" Then
				With mobjError
					.ClassName = "CblvCmpSpecFuns"
					.Description = rpLang("CblvCmpSpecFuns", 23, 2, 1) + strNewSegmentAttr & "'." & vbCrLf & .Description
					.Number = 141
					.ProcedureName = "CreateStrSection"
					Exit Function
				End With
			End If
			
		End If
		' Foreign segments keep only sections selected against the source attribute and level; a
		' view source then filters the result again.
		If strSourceMechanism = "foreign" And strSegmentAttribute <> "" Then
			strSegmentAttribute = SelectSections(strSegmentAttribute, strSourceAttribute, strSourceSecrecyLev, True, False)
		End If
		
		If strViewSrcAtt <> "" Then
			strSegmentAttribute = SelectSections(strSegmentAttribute, strViewSrcAtt, strViewSrcSecLev, False, False)
		End If
		' An empty list stays "". Otherwise the list is deduped once more, and
		' RemoveRedundantCharacters strips the extra ";" left where duplicates were blanked.
		If strSegmentAttribute = "" Then
        Else
            arrNewSections = GetUniqSections(strSegmentAttribute)
            If arrNewSections Is Nothing Then
                CreateStrSection = strOldSegmentAttr
            Else
                CreateStrSection = rpU.RemoveRedundantCharacters(Join(arrNewSections, ";"), ";", True)
            End If
		End If
		
	End Function
	
	''' <summary>
	''' Keeps entries in their original positions, merging each later duplicate name into its first
	''' occurrence via SelectLevels and blanking it to "". When not Nothing, the array has one
	''' element per ";"-separated part. For example, "A:1;B:2;A:3" gives A with the levels selected
	''' from "1" and "3", then "B:2", then "". Returns Nothing when mobjError is set during the
	''' scan.
	''' </summary>
	Public Function GetUniqSections(ByVal strSectionsExpr As String) As String()
        ' #U0 PUBLIC CALLED_BY cblvCmpSpecFuns:
        ' #U0 n/i
        ' #72 1.106 Дубликаты секций в строке секций
		
		Dim arrSections() As String
		Dim i As Integer
		Dim j As Integer
		Dim lngLevel As Short
		
		
		Dim ind As Short
		Dim ind2 As Short
		
		GetUniqSections = Nothing
		strSectionsExpr = Replace(strSectionsExpr, " ", "")
		arrSections = Split(strSectionsExpr, ";")
		ind = 0
		ind2 = 0
		' ind mirrors i and ind2 mirrors j. Because arrSections(i) is overwritten in place, later
		' matches in the same pass merge into the levels already combined.
		For i = 0 To UBound(arrSections)
			For j = 0 To UBound(arrSections)
				' Blanked entries are skipped so a merged duplicate is not merged again.
				If arrSections(j) <> "" Then
					If GetAndCheckSectNm(arrSections(i)) = GetAndCheckSectNm(arrSections(j)) And ind <> ind2 Then 'case SSE244600 11.06.98
						arrSections(ind) = GetAndCheckSectNm(arrSections(i)) & ":" & SelectLevels(rXdU.GetSectionLevels(arrSections(i)), rXdU.GetSectionLevels(arrSections(j)), False, False, lngLevel)
						arrSections(ind2) = ""
						If mobjError.Number <> 0 Then Exit Function
					End If
					If mobjError.Number <> 0 Then Exit Function
				End If
				ind2 = ind2 + 1
			Next 
			ind2 = 0
			ind = ind + 1
		Next 
		ind = 0
		GetUniqSections = arrSections
		
	End Function
	
	''' <summary>
	''' Thin wrapper; all checking and formatting come from CheckToolLevels.
	''' </summary>
	Public Function CreateStrToolLevel(ByRef strDocPropValue As String, ByRef strDocName As String) As String
		' #U0 Public CALLED_BY CblvCmpMaster.ProcessToolInfoElement
        ' #U0 Creates str of tool levels (source sections) attribute for msg
		
        CreateStrToolLevel = CheckToolLevels(strDocPropValue, strDocName)
		
	End Function
	
	''' <summary>
	''' Rewrites a "name:levels;..." list, passing each name through GetAndCheckSectNm and each
	''' level list through CheckToolLevels. strDocPropValue is ByRef, so the caller's variable comes
	''' back trimmed and without a trailing ";". On an error from either check, the untrimmed input
	''' is returned.
	''' </summary>
	Public Function CreateStrToolSection(ByRef strDocPropValue As String, ByRef strDocName As String) As String
        ' #U0 Public CALLED_BY CblvCmpMaster.ProcessToolInfoElement
        ' #U0 Creates string of tool sections (source sections) attribute for msg
		
		Dim arrLevels() As String
		Dim ind As Short
		Dim strOldValue As String
		
		strOldValue = strDocPropValue
		CreateStrToolSection = ""
		If strDocPropValue = "" Then Exit Function
		strDocPropValue = Trim(strDocPropValue)
		If strDocPropValue = "" Then Exit Function
		' Dropping the trailing ";" stops Split from yielding an empty last entry.
		If VB.Right(strDocPropValue, 1) = ";" Then strDocPropValue = VB.Mid(strDocPropValue, 1, Len(strDocPropValue) - 1)
		arrLevels = Split(strDocPropValue, ";")
		For ind = 0 To UBound(arrLevels)
			arrLevels(ind) = GetAndCheckSectNm(arrLevels(ind)) & ":" & CheckToolLevels(rXdU.GetSectionLevels(arrLevels(ind)), strDocName)
			If mobjError.Number <> 0 Then
				CreateStrToolSection = strOldValue
				Exit Function
			End If
		Next 
		CreateStrToolSection = Join(arrLevels, ";")
		
	End Function
	
	''' <summary>
	''' Sets pseudo-subarea-no only on a segment that has a pseudo-area-no and no subarea yet. A
	''' segment whose parent lies in another pseudo area gets a fresh number. Within the same area,
	''' a fresh number is issued if one repeatable level is found: the source segment itself or a
	''' named non-"content" step on the path. Otherwise the parent's number is copied, and a second
	''' repeatable level records error 182.
	''' </summary>
	Public Function SetPseudoSubAreaNo(ByRef objSegmElm As MSXML2.IXMLDOMElement, ByRef objPsSrcSgmElem As MSXML2.IXMLDOMElement) As Boolean
		' #U0 PUBLIC_DOC SetPseudoSubAreaNo
		Dim objParentElm As MSXML2.IXMLDOMElement
		Dim objChildElm As MSXML2.IXMLDOMElement
		Dim strNodeWay As String
		Dim strTmpPsAreaNo As String
		Dim arrRelWays() As String
		Dim j As Short
		Dim strSourceWay As String
		Dim blnPrevRelWayIsContext As Boolean = False
		
		strTmpPsAreaNo = rpU.GetAttribute(objSegmElm, "pseudo-area-no")
		If strTmpPsAreaNo = "" Then Exit Function
		
		' getAttribute yields DBNull for an absent attribute, so an existing subarea number is
		' never overwritten.
		If IsDBNull(objSegmElm.getAttribute("pseudo-subarea-no")) Then
			If rpU.GetAttribute(objSegmElm.parentNode, "pseudo-area-no") <> strTmpPsAreaNo Then
				objSegmElm.setAttribute("pseudo-subarea-no", CStr(rpCompleting.GetNewPseudoSubAreaNo()))
			Else
				If objPsSrcSgmElem Is Nothing Then Exit Function
				' #81 v. 1.22+
				If rXdU.IsSegmentRepeatable(objPsSrcSgmElem) Then SetPseudoSubAreaNo = True
				
				strSourceWay = rpU.GetAttribute(objSegmElm.parentNode, "xpsource-way")
				
				If strSourceWay = "" Then Exit Function
				'v 1.26
				objParentElm = objSegmElm.selectSingleNode(strSourceWay)
				If objParentElm Is Nothing Then
					objSegmElm.setAttribute("pseudo-subarea-no", CStr(rpCompleting.GetNewPseudoSubAreaNo()))
					SetPseudoSubAreaNo = True
					Exit Function
				End If
				strNodeWay = rXdU.GetRelRefBetween(objParentElm, objPsSrcSgmElem, "", "")
				If strNodeWay = "" Then Exit Function
				arrRelWays = Split(strNodeWay, "/")
				objChildElm = objParentElm
				
				' The final path step is not walked. "", "." and ".." steps set the context flag,
				' which is cleared at the end of the same iteration, so only named steps are
				' tested for repeatability.
				For j = 0 To UBound(arrRelWays) - 1
					Select Case arrRelWays(j)
						Case ".", ""
                            blnPrevRelWayIsContext = True
						Case ".."
							objChildElm = objChildElm.parentNode
							rpU.GetAttribute(objChildElm, "name")
                            blnPrevRelWayIsContext = True
                        Case Else
							' A named step with no matching child ends the function without
							' setting the attribute.
							objChildElm = objChildElm.selectSingleNode("*[@name='" & arrRelWays(j) & "']")
                            If objChildElm Is Nothing Then Exit Function
					End Select
					If Not blnPrevRelWayIsContext Then
						If rXdU.IsSegmentRepeatable(objChildElm) And objChildElm.nodeName <> "content" Then
							'#71 v. 1.21
							If SetPseudoSubAreaNo Then
								' Meeting a second repeatable level on the path is an error,
								' reported with the segment's XDS way and a False result.
								With mobjError
									.ClassName = "CblvCmpSpecFuns"
									.Description = rpLang("CblvCmpSpecFuns", 23, 3, 1)
									.Number = 182
									.ProcedureName = "SetPseudoSubAreaNo"
									.Reference = rXdU.GetSegmentWayInXDS(objSegmElm)
									SetPseudoSubAreaNo = False
									Exit Function
								End With
							End If
							SetPseudoSubAreaNo = True
                            blnPrevRelWayIsContext = False
                        End If
                    Else
                        blnPrevRelWayIsContext = False
                    End If
				Next j
				' One repeatable level gives a new number; none means the segment shares its
				' parent's subarea.
				If SetPseudoSubAreaNo Then
					objSegmElm.setAttribute("pseudo-subarea-no", CStr(rpCompleting.GetNewPseudoSubAreaNo()))
				Else
					objSegmElm.setAttribute("pseudo-subarea-no", rpU.GetAttribute(objSegmElm.parentNode, "pseudo-subarea-no"))
					SetPseudoSubAreaNo = True
				End If
			End If
		End If
	End Function
	
	''' <summary>
	''' Checks and normalizes the "pseudo-behaviour" attribute, a ";"-list of "name:value" pairs.
	''' Only new-on-edit (true/yes/false/no, rewritten as true or false) and select-top (1 to 10000)
	''' are accepted. Any other name, or an empty name or value, records error 149 and returns "".
	''' For example, " new-on-edit : Yes ;select-top:5;" becomes "new-on-edit:true;select-top:5".
	''' </summary>
	Public Function CreateStrPseudoBehaviour(ByRef objSegmentElm As MSXML2.IXMLDOMElement) As String
		
		' #U0 PUBLIC_DOC CreateStrPseudoBehaviour CONFIRMED_BY_REFVIEW
        ' #U0 NOT_VERIFIED called from App :: AddRefDoc
		
		' #U2 0 v 1.50 DOC_UPD
		' #U2 1 v 3.19 ALGO_CHANGE
		' #U2 2 v 6.29 ALGO_CHANGE
        ' #U2 3 v 6.84/7.20 ALGO_CHANGE
		
        ' #198 v. 3.19
        ' #212 v. 6.91/7.28 more behaviours
		
		' ShowDocu 23
		' #U1 DOC_UPD #34
		
		Dim strPseudoBehValue As String
		Dim arrPseudoBehaviours() As String
		Dim strBehaviour As String
		
		Dim lngTopLevels As Long
		Dim j As Short
		CreateStrPseudoBehaviour = ""
		Dim objComment As MSXML2.IXMLDOMElement = Nothing
		Dim strBehValue As String
		Dim strErr As String = ""
		
		strPseudoBehValue = Trim(rpU.GetAttribute(objSegmentElm, "pseudo-behaviour"))
		If strPseudoBehValue = "" Then Exit Function
		
		arrPseudoBehaviours = Split(strPseudoBehValue, ";")
		
		For j = 0 To UBound(arrPseudoBehaviours)
			' Only an empty last entry, from a trailing ";", is skipped; an empty entry elsewhere
			' fails the name/value check.
			If j = UBound(arrPseudoBehaviours) And Trim(arrPseudoBehaviours(j)) = "" Then Exit For
			
			strBehaviour = Trim(rpU.SubstrBefore(arrPseudoBehaviours(j), ":"))
			strBehValue = Trim(rpU.SubstrAfter(arrPseudoBehaviours(j), ":"))
			If strBehaviour = "" Or strBehValue = "" Then
				strErr = rpLang("CblvCmpSpecFuns", 2, 6, 1) & "pseudo-behaviour" & rpLang("CblvCmpSpecFuns", 2, 6, 2) ' just in case
				GoTo PseudoBehErr
			End If
			'v 3.38
			Select Case strBehaviour
				Case "new-on-edit"
					Select Case LCase(strBehValue)
						Case "true", "yes"
							strBehValue = "true"
						Case "false", "no"
							strBehValue = "false"
						Case Else
							strErr = rpLang("CblvCmpSpecFuns", 2, 12, 1)
							GoTo PseudoBehErr
					End Select
				Case "select-top" '#v.6.91/7.28
					lngTopLevels = rpU.ConvStrToLngLng(strBehValue)
					If lngTopLevels < 1 Or lngTopLevels > 10000 Then ' v. 6.96
						strErr = rpLang("CblvCmpSpecFuns", 2, 13, 1)
						GoTo PseudoBehErr
					End If
				Case Else
					strErr = rpLang("CblvCmpSpecFuns", 3, 4, 1) & IIf(strBehaviour <> "", rpLang("CblvCmpSpecFuns", 3, 4, 2) & strBehaviour & rpLang("CblvCmpSpecFuns", 3, 4, 3), "")
					GoTo PseudoBehErr
			End Select
			'end v. 6.91/7.28
			arrPseudoBehaviours(j) = strBehaviour & ":" & strBehValue
		Next j
		
		CreateStrPseudoBehaviour = Replace(Join(arrPseudoBehaviours, ";"), ";;", ";")
		If VB.Right(CreateStrPseudoBehaviour, 1) = ";" Then
			CreateStrPseudoBehaviour = VB.Mid(CreateStrPseudoBehaviour, 1, Len(CreateStrPseudoBehaviour) - 1)
		End If
		
		Exit Function
		
' Every validation failure jumps here, with strErr holding the specific reason appended to the
' general message.
PseudoBehErr:
		
		With mobjError
			.ClassName = "CblvCmpSpecFuns"
			.Description = rpLang("CblvCmpSpecFuns", 3, 9, 1) & "pseudo-behaviour" & rpLang("CblvCmpSpecFuns", 3, 9, 2) & strErr
			.Number = 149
			.ProcedureName = "CreateStrPseudoBehaviour"
			CreateStrPseudoBehaviour = ""
			
		End With
		
	End Function
End Class
