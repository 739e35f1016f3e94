' Checks that the references in a '~'-delimited expression resolve to nodes in the XML document,
' and records any that do not as a stop reason on the matched element. Tokens tagged 'a' are
' looked up under the nearest content node, and tokens tagged 'r' under the matched element.
' Option Compare Text makes the prefix tests case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2

Partial Friend Class CblvCmpSpecFuns
	
	'*****************************************************************************************************
	' Check for the local references in the 'strExpress'
	'*****************************************************************************************************
	
	Private Function LocalRefsCheck(ByRef strExpress As String, ByRef objMatchSegm As MSXML2.IXMLDOMElement, ByRef strAttribName As String) As Boolean
		Dim bRefsOK As Boolean
		Dim aExpress() As String
		Dim strOp As String
		Dim strCategor As String
		Dim objRefSegm As IXMLDOMElement
		Dim bPrevCondOK As Boolean
		Dim strStopReas As String
		Dim i As Short
		
		strStopReas = vbNullString
		
        If strExpress = vbNullString Then
            LocalRefsCheck = True
            Exit Function
        End If
		
		' Returns False without a stop reason when the element is Nothing, lies outside a
		' DocumentDef, has no content ancestor-or-self, or the expression lacks a leading '~'.
		If Not objMatchSegm Is Nothing Then
			objRefSegm = objMatchSegm.selectSingleNode("ancestor-or-self::content")
			If Not objMatchSegm.selectSingleNode("ancestor::DocumentDef") Is Nothing Then
				If Not objRefSegm Is Nothing Then
					If Left(strExpress, 1) = "~" Then
						' The leading '~' leaves element 0 empty, so the loop starts at 1;
						' '~aFoo~inX~rBar' yields aFoo, inX, rBar.
						aExpress = Split(strExpress, "~")
						For i = 1 To UBound(aExpress)
							strOp = Left(aExpress(i), 2)
							strCategor = Left(aExpress(i), 1)
							
							'Ignore parameters and constants
							If strOp = "in" Or strOp = "jd" Or strOp = "xl" Or strOp = "xr" Then
								' Flags the next token to be skipped, so in the example rBar goes
								' unchecked.
								bPrevCondOK = True
							Else
								If Not bPrevCondOK And strCategor = "a" Then
									' Check the variable existance
									
									If objRefSegm.selectSingleNode("." & RpTransfer.rXdU.ConvertReferenceToXDSPath(Mid(aExpress(i), 3), False, False)) Is Nothing Then
										strStopReas = strStopReas & IIf(strStopReas = "", "", "; ") & Mid(aExpress(i), 3)
									End If
									bPrevCondOK = False
								ElseIf Not bPrevCondOK And strCategor = "r" Then 
									' Check the variable existance
									If objMatchSegm.selectSingleNode(RpTransfer.rXdU.ConvertReferenceToXDSPath(Mid(aExpress(i), 3), False, False)) Is Nothing Then
										strStopReas = strStopReas & IIf(strStopReas = "", "", "; ") & Mid(aExpress(i), 3)
									End If
									bPrevCondOK = False
								Else
									bPrevCondOK = False
								End If
							End If
						Next 
							
						' Missing names are joined with '; ' and wrapped with the attribute name
						' in localized text, and the result stays False.
						If strStopReas <> vbNullString Then
							RpTransfer.rXdU.SetStopReason(objMatchSegm, RpTransfer.rpLang("CblvCmpSpecFuns", 32, 9, 1, False, "", False) & strAttribName & RpTransfer.rpLang("CblvCmpSpecFuns", 32, 9, 2, False, "", False) & strStopReas & RpTransfer.rpLang("CblvCmpSpecFuns", 32, 9, 3, False, "", False), False, False, False)
						Else
							LocalRefsCheck = True
						End If
					End If
				End If
			End If
		End If
		
	End Function
End Class
