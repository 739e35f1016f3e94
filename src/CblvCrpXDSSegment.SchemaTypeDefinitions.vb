' Builds XML Schema type definitions on demand inside an MSXML schema document, deriving each
' type's base, facets and extra attributes from an underscore-separated type name. The function
' first resolves any named base type by calling itself, then reuses a top-level simpleType or
' complexType of the requested name or creates one, and returns the name callers should reference.
' Option Compare Text makes every string comparison here case-insensitive, including the Select
' Case token tests. It reads the segment element in mobjSegmElm and uses DTypePart1 and DTypePart2
' as length and scale values.
Option Compare Text
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Partial Friend Class CblvCrpXDSSegment


    ''' <summary>
    ''' The result is usually strTypeName, but for kinds such as bool or date it becomes a built-in
    ''' name and the new type is removed again, so callers must use the returned name.
    ''' </summary>
    Private Function ProvideRootTypeDefByName(ByRef objDocElem As MSXML2.IXMLDOMElement, strTypeName As String, Optional strSimpleTypeName As String = "", Optional blnAnyAttrib As Boolean = False, Optional blnSelectOption As Boolean = False) As String

        ProvideRootTypeDefByName = strTypeName


        'Provide simple Type Root !..
        If strSimpleTypeName <> "" And strSimpleTypeName <> strTypeName Then
            ' The base is resolved before the lookup, so it is created even when strTypeName
            ' already exists; strSimpleTypeName is ByVal, so the caller's value is unchanged.
            strSimpleTypeName = Me.ProvideRootTypeDefByName(objDocElem, strSimpleTypeName)
        Else
            ' Clearing a base equal to the type itself stops a type from extending itself and
            ' selects the no-base path below.
            strSimpleTypeName = ""
        End If

        ' Only direct children of the schema root are searched; a match leaves the document
        ' unchanged.
        Dim objType As MSXML2.IXMLDOMElement = objDocElem.selectSingleNode("/*/*[(local-name()='simpleType' or local-name()='complexType') and @name='" & strTypeName & "']")
        If Not objType Is Nothing Then

        Else

            Dim objTypeDef As MSXML2.IXMLDOMElement
            Dim objFirstAttr As MSXML2.IXMLDOMElement
            Dim arstrSplit As String()
            Dim lngCnt As Long
            Dim lngOff As Long

            ' Area segments and attribute-carrying types need a complexType because XSD attributes
            ' cannot sit on a simpleType; element segments get simpleContent, others
            ' complexContent.
            If Me.mobjSegmElm.nodeName = "area" Or blnAnyAttrib Then

                objType = RpTransfer.rpU.InsertXSDComplexType(objDocElem, strTypeName, False, False)

                If Me.mobjSegmElm.nodeName = "element" Then

                    objTypeDef = RpTransfer.rpU.InsertXSDSimpleContent(objType, False)

                Else

                    objTypeDef = RpTransfer.rpU.InsertXSDComplexContent(objType, "", False)

                End If
            Else

                objType = RpTransfer.rpU.InsertXSDSimpleType(objDocElem, strTypeName, False, False)
                objTypeDef = objType
            End If

            ' For example "varc_40_chg_man" splits into varc, 40, chg and man; the first token
            ' picks the base type.
            arstrSplit = VB.Split(strTypeName, "_")

            Select Case arstrSplit(0)


                Case "char", "varc", "text" 'left-aligned 

                    If strSimpleTypeName = "" Then

                        ' With a named base no restriction is added here, since the base is
                        ' extended later; select options skip the length facets.
                        objFirstAttr = RpTransfer.rpU.InsertXSDRestriction(objTypeDef, "xsd:string", False)

                        If blnSelectOption Then

                        ElseIf arstrSplit(0) = "char" Then
                            RpTransfer.rpU.InsertXSDFasset(objFirstAttr, "length", DTypePart1, False)
                        Else

                            RpTransfer.rpU.InsertXSDFasset(objFirstAttr, "minLength", "0", False)
                            RpTransfer.rpU.InsertXSDFasset(objFirstAttr, "maxLength", DTypePart1, False)

                        End If
                    End If

                    ' Tokens 0 and 1 are kind and length, so flag scanning starts at index 2, at
                    ' "chg" in the example above.
                    lngOff = 2


                Case "numb", "curr", "nkey"

                    If strSimpleTypeName = "" Then

                        ' A scale of "0" or an nkey gives xsd:integer; otherwise xsd:decimal with
                        ' DTypePart2 as fractionDigits.
                        If DTypePart2 = "0" Or arstrSplit(0) = "nkey" Then
                            objFirstAttr = RpTransfer.rpU.InsertXSDRestriction(objTypeDef, "xsd:integer", False)

                        Else
                            objFirstAttr = RpTransfer.rpU.InsertXSDRestriction(objTypeDef, "xsd:decimal", False)

                            If Not blnSelectOption Then
                                RpTransfer.rpU.InsertXSDFasset(objFirstAttr, "fractionDigits", DTypePart2, False)
                            End If
                        End If

                        If blnSelectOption Then

                        ElseIf arstrSplit(0) = "nkey" Then

                            RpTransfer.rpU.InsertXSDFasset(objFirstAttr, "minExclusive", "0", False)
                            RpTransfer.rpU.InsertXSDFasset(objFirstAttr, "maxExclusive", "9223372036854775807", False)

                        Else

                            ' Both exclusive bounds append the GetNulls result for DTypePart1,
                            ' converted to an integer, to "-1" and "1".
                            RpTransfer.rpU.InsertXSDFasset(objFirstAttr, "minExclusive", "-1" & RpTransfer.rpU.GetNulls(RpTransfer.rpU.ConvStrToInt(DTypePart1)), False)
                            RpTransfer.rpU.InsertXSDFasset(objFirstAttr, "maxExclusive", "1" & RpTransfer.rpU.GetNulls(RpTransfer.rpU.ConvStrToInt(DTypePart1)), False)

                        End If
                    End If
                    ' Numeric names carry kind, length and scale, so flags start at index 3.
                    lngOff = 3

                Case Else
                    If strSimpleTypeName = "" And arstrSplit(0) <> "area" Then

                        Select Case arstrSplit(0)

                            Case "bool"
                                ProvideRootTypeDefByName = "fbool"
                            Case "date", "time"
                                ProvideRootTypeDefByName = "xsd:" & arstrSplit(0)
                            Case "date-time"
                                ProvideRootTypeDefByName = "xsd:dateTime"
                            Case Else
                                ProvideRootTypeDefByName = "xsd:string"

                        End Select

                        ' The created type is dropped because the returned built-in name replaces
                        ' it; area names keep theirs for the anyType restriction.
                        objDocElem.removeChild(objType)

                    End If

                    lngOff = 1

            End Select

            'Provide attributes for RowOperations and Changes ...

            If (strSimpleTypeName <> "" Or arstrSplit(0) = "area") And blnAnyAttrib Then

                If arstrSplit(0) = "area" Then
                    objFirstAttr = RpTransfer.rpU.InsertXSDRestriction(objTypeDef, "xsd:anyType", False)
                Else
                    ' Attributes go on an extension of the resolved base, so its value
                    ' restrictions still apply.
                    objFirstAttr = RpTransfer.rpU.InsertXSDExtension(objTypeDef, strSimpleTypeName, False)
                End If

                ' Flags are read in order from lngOff; "key" adds both fdk and fsk, "fdk" adds
                ' only fdk.
                For lngCnt = lngOff To UBound(arstrSplit)

                    Select Case arstrSplit(lngCnt)


                        Case "chg"
                            RpTransfer.rpU.InsertXSDAttribute(objFirstAttr, "changed", "fbool", "", "", "", False)
                        Case "man"
                            RpTransfer.rpU.InsertXSDAttribute(objFirstAttr, "manual", "fbool", "", "", "", False)
                        Case "src"
                            RpTransfer.rpU.InsertXSDAttribute(objFirstAttr, "source", "xsd:string", "", "", "", False)
                        Case "rep"
                            RpTransfer.rpU.InsertXSDAttribute(objFirstAttr, "skey", "pkey", "", "required", "", False)
                            RpTransfer.rpU.InsertXSDAttribute(objFirstAttr, "deleted", "fbool", "", "", "", False)

                        Case "kch"
                            RpTransfer.rpU.InsertXSDAttribute(objFirstAttr, "change-key", "fbool", "", "", "", False)

                        Case "key", "fdk"
                            RpTransfer.rpU.InsertXSDAttribute(objFirstAttr, "fdk", "fkey", "", "required", "", False)
                            If arstrSplit(lngCnt) = "key" Then RpTransfer.rpU.InsertXSDAttribute(objFirstAttr, "fsk", "fkey", "", "required", "", False)

                        Case "fsk"
                            RpTransfer.rpU.InsertXSDAttribute(objFirstAttr, "fsk", "fkey", "", "required", "", False)

                        Case Else
                            ' The first unrecognised token ends the scan, so later valid flags are
                            ' ignored.
                            Exit For

                    End Select

                Next

            End If

        End If

    End Function

End Class
