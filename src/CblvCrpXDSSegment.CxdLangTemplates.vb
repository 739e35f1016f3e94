Option Compare Text

Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Partial Friend Class CblvCrpXDSSegment
#Region "Member variables"
#End Region

    Private Function ReflectInCxdLangTemps(ByRef objTempCxdStrucParElem() As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement()
        Dim objElm As MSXML2.IXMLDOMElement
        Dim objNdListOpt As MSXML2.IXMLDOMNodeList
        Dim objNdCxdChrdLang As MSXML2.IXMLDOMElement = Nothing
        Dim objElmActLang As MSXML2.IXMLDOMElement
        Dim obTempCxdStrucParElem As MSXML2.IXMLDOMElement
        Dim sLangCode As String
        ' The result has one slot per input structure, filled at the same index, so the two arrays
        ' stay aligned.
        Dim objTempCxdStrucElem(UBound(objTempCxdStrucParElem)) As MSXML2.IXMLDOMElement

        Dim objNdListParam As MSXML2.IXMLDOMNodeList
        Dim objElmParam As MSXML2.IXMLDOMElement
        Dim objElmParamLang As MSXML2.IXMLDOMElement

        Dim iSegmStCount As Short = 0

        For Each obTempCxdStrucParElem In objTempCxdStrucParElem
            ' The language code comes from the enclosing document's header, so every structure
            ' must be inside a document element.
            sLangCode = rpU.GetChildNdAttr(obTempCxdStrucParElem, "ancestor::*[local-name()='document']/*[local-name()='header']/*[local-name()='lang']", "code")
            ' The last argument is True only when the segment sits directly under a content
            ' element.
            objTempCxdStrucElem(iSegmStCount) = rXdU.InsertCxdLangBySegment(mobjSegmElm, obTempCxdStrucParElem, "name", sLangCode, mobjSegmElm.parentNode.nodeName = "content")
            ' second: go through the select options
            objNdListOpt = mobjSegmElm.selectNodes("select/option")
            Dim iSegmSSCount As Short
            For iSegmSSCount = 0 To objNdListOpt.length - 1
                ' Options are attached under this structure's name entry, not under the segment
                ' itself.
                rXdU.InsertCxdLangBySegment(objNdListOpt.Item(iSegmSSCount), objTempCxdStrucElem(iSegmStCount), "value", sLangCode, False)
            Next
            '' maps for chd segment
            If iSegmStCount = 0 Then
                ' Yes/no labels are added only to the first language structure, and only for a
                ' bool segment of type chd; an empty true or false label is skipped.
                If DTypePart0 = "bool" Then
                    If FTypePart0 = "chd" Then
                        If FTypePart1 <> "" Then
                            objElmActLang = rpU.InsertElm(objTempCxdStrucElem(iSegmStCount), "cxd:lang", False, Nothing, "", False)
                            objElmActLang.setAttribute("value", "true")
                            objElmActLang.setAttribute("label", FTypePart1)
                        End If
                        If FTypePart2 <> "" Then
                            objElmActLang = rpU.InsertElm(objTempCxdStrucElem(iSegmStCount), "cxd:lang", False, Nothing, "", False)
                            objElmActLang.setAttribute("value", "false")
                            objElmActLang.setAttribute("label", FTypePart2)
                        End If
                    End If
                End If
            End If

            '' param actions: maps. NO ACTION LABELS possible for xds crpCblv segments (only $$ places: front, end): so ignore actionLabels
            '' actions: join of action content annotation (each action in a row, \n separated)

            '''' replic-Xds cxd migration, quavarel version 8.0: if the select values are removed, the name migration still always must happen, then handled by rXdU
            objNdListOpt = ActionNdList
            If objNdListOpt.length > 0 Then
                ' The actions container is made only when actions exist; otherwise it stays
                ' Nothing and the loop below does not run.
                objNdCxdChrdLang = rpU.InsertElm(objTempCxdStrucElem(iSegmStCount), "cxd:actions", False, Nothing, "", False)
            End If
            Dim iSegmActCount As Short
            For iSegmActCount = 0 To objNdListOpt.length - 1 'should be maximum ONE!!!!
                objElm = rXdU.InsertCxdLangBySegment(objNdListOpt.Item(iSegmActCount), objNdCxdChrdLang, "name", sLangCode, False)
                ' second: go through the params and their select options
                objNdListParam = objNdListOpt.Item(iSegmActCount).selectNodes("param[@name[.!='']]")
                ' Only params with a non-empty name get an entry.
                For Each objElmParam In objNdListParam
                    objElmParamLang = rpU.InsertElm(objElm, "cxd:lang", False, Nothing, "", False)
                    objElmParamLang.setAttribute("name", objElmParam.getAttribute("name"))
                    objElmParamLang.setAttribute("label", rpU.GetAttribute(objElmParam, "label"))
                    objElmParamLang.setAttribute("descr", rpU.GetAttribute(objElmParam, "descr"))
                Next
            Next ' next action
            iSegmStCount = iSegmStCount + 1
        Next
        Return objTempCxdStrucElem

    End Function
End Class
