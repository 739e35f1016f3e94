Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class CblvCrpXDSSegment

    ''' <summary>
    ''' This returns the add-assign string for a linked-offer table. It returns "" when any required
    ''' word is missing or any reference fails to resolve.
    ''' </summary>
    Private Function GetLkoAddsAttribStr() As String
        'Solo per il momento gestiamo solo gli add-assign-list per le tabelle
        Dim strOut As String = ""
        Dim lkoWordStr As String
        Dim lkoValStr As String
        Dim iXDocDefNd As MSXML2.IXMLDOMElement
        Dim iRefElm As MSXML2.IXMLDOMElement
        Dim lkoRefElm As MSXML2.IXMLDOMElement
        Dim elemToUseNd As MSXML2.IXMLDOMElement
        Dim cellsList As String
        Dim arrCells() As String = {}
        Dim arrTempFilter() As String = {}
        Dim reqElemTbStyleRef As String
        Dim newIndRefToElm As String
        Dim strFilter As String
        Dim y As Short
        Dim blnStrAddAssignIsEmpty As Boolean
        Dim blnOkAddAssign As Boolean
        Dim elemConStr As String
        Dim LinkedOffersStr As String
        Dim arrAddAttrib() As String = {}
        Dim arrLkoAddsElm() As String = {}

        LinkedOffersStr = LinkedOffer
        If LinkedOffersStr = "" Then GoTo Exit_Function

        'Otteniamo gli elementi simplificati per identificare quali attributi ci interessano
        cellsList = RpTransfer.rpU.GetWordValue(LinkedOffersStr, "add-assign-list", False)
        If cellsList = "" Then GoTo Exit_Function

        'Il caso dell'assegnazioni indirette lo consideriamo appositamente dopo
        'Se incontriamo una singola assegnazione diretta STOP

        iXDocDefNd = OwnDocDefNd

        ' This builds one "/.." step per ancestor of the segment below DocumentDef. With 2
        ' ancestors, ReDim gives 3 empty slots, Join gives "/../..", and Mid drops the leading "/"
        ' to leave "../..". With 0 ancestors the result is "".
        ReDim arrTempFilter(mobjSegmElm.selectNodes("ancestor::*[ancestor::DocumentDef]").length)
        elemConStr = Mid(Join(arrTempFilter, "/.."), 2)

        reqElemTbStyleRef = RpTransfer.rpU.GetWordValue(LinkedOffersStr, "repeat-reference", False)
        If reqElemTbStyleRef = "" Then GoTo Exit_Function

        ' A reference starting with "." is resolved from this segment. Any other reference is
        ' resolved from the document's content root, after the ancestor climb built above.
        If Left(reqElemTbStyleRef, 1) = "." Then
            'Il reqElemTbStyleRef è riferito allo stesso documento alla radice
            iRefElm = mobjSegmElm.selectSingleNode(RpTransfer.rXdU.ConvertSimpRefToXDSPath(reqElemTbStyleRef, False))
            ' newIndRefToElm is the document-level reference of the repeat element. It is the base
            ' for every relative reference built later.
            newIndRefToElm = RpTransfer.rXdU.GetSegmentReferenceInDocument(iRefElm)
            elemConStr = reqElemTbStyleRef
        Else
            iRefElm = iXDocDefNd.selectSingleNode("content" & RpTransfer.rXdU.ConvertSimpRefToXDSPath(reqElemTbStyleRef, False))
            newIndRefToElm = reqElemTbStyleRef
            elemConStr = elemConStr & reqElemTbStyleRef
        End If
        If iRefElm Is Nothing Then GoTo Exit_Function

        'Controlliamo se esiste un items-filter e lo applichiamo
        strFilter = RpTransfer.rpU.GetWordValue(LinkedOffersStr, "items-filter", False)

        blnOkAddAssign = True
        If strFilter <> "" Then
            arrTempFilter = Split(strFilter, "~", -1, CompareMethod.Text)
            ' Index 0 of the split filter is never rewritten. Only the "~"-separated tokens after
            ' it are checked for an "r" or "a" prefix, and Mid(..., 3) drops that two-character
            ' prefix.
            For y = 1 To UBound(arrTempFilter)
                If Left(arrTempFilter(y), 1) = "r" Then
                    elemToUseNd = mobjSegmElm.selectSingleNode(RpTransfer.rXdU.ConvertReferenceToXDSPath(Mid(arrTempFilter(y), 3), False, False))
                    If elemToUseNd Is Nothing Then GoTo Exit_Function
                    Call RpTransfer.rpU.AddStringToArray(arrLkoAddsElm, "e" & elemToUseNd.getAttribute("id") + "=" & Mid(arrTempFilter(y), 3) & "[1]", False, False, False)
                    'In Add-assign-list verra sostituito con vs#e[id]#
                    arrTempFilter(y) = "vs#e" & elemToUseNd.getAttribute("id") + "#"
                    ' Any "r" token makes the element assignments collected in arrLkoAddsElm
                    ' appear in the middle field of the result.
                    blnOkAddAssign = False
                ElseIf Left(arrTempFilter(y), 1) = "a" Then
                    elemToUseNd = iXDocDefNd.selectSingleNode("content" & RpTransfer.rXdU.ConvertReferenceToXDSPath(Mid(arrTempFilter(y), 3), False, False))
                    If elemToUseNd Is Nothing Then GoTo Exit_Function
                    ' An "a" token keeps its second character, takes "r" as its first, and is
                    ' rewritten as a reference relative to newIndRefToElm.
                    arrTempFilter(y) = "r" & Mid(arrTempFilter(y), 2, 1) & RpTransfer.rpU.GetRelRefBetweenGnrl(newIndRefToElm, (Mid(arrTempFilter(y), 3)))
                End If
            Next

            ' The rewritten tokens are rejoined with "~" and appended as an XSLT predicate on the
            ' path.
            elemConStr = elemConStr & "[" & RpTransfer.rpU.TranslateExpressForXSLT(Join(arrTempFilter, "~"), RpTransfer.rpU.GetChildNdText(iXDocDefNd, "name"), "", "", "", "") & "]"

        End If

        'Controlliamo ora che le celle siano contenute nell'elemento su cui è stata costituita la condizione di filtraggio
        If iRefElm.nodeName = "area" Then
            'Risaliamo alla Label
            lkoValStr = RpTransfer.rpU.GetWordValue(LinkedOffersStr, "element-reference", False)
            ' The label must lie under the repeat reference. The text of element-reference past
            ' the length of newIndRefToElm is appended to elemConStr, so "/a/b" and "/a/b/c"
            ' append "/c".
            lkoRefElm = iXDocDefNd.selectSingleNode("content" & RpTransfer.rXdU.ConvertSimpRefToXDSPath(lkoValStr, False))
            If lkoRefElm Is Nothing Then GoTo Exit_Function
            'La Label ha stesso Rif. Prod.
            elemConStr = elemConStr & Mid(lkoValStr, Len(newIndRefToElm) + 1)
        Else
            lkoRefElm = iRefElm
            lkoValStr = newIndRefToElm
        End If


        'Ora analizziamo il percorso relativo ad ogni elemento individuato
        arrCells = Split(cellsList, ",", -1, CompareMethod.Text)
        blnStrAddAssignIsEmpty = True
        For y = 0 To UBound(arrCells)

            'Verifichiamo se l'elemento su cui si è fatta l'assegnazione esista ancora
            'o se sia stato eliminato 
            arrTempFilter = Split(arrCells(y), "=", -1, CompareMethod.Text)
            ' Each cell is "left=right". The left side is resolved relative to the segment and the
            ' right side under the document content. A side that no longer resolves is blanked.
            If mobjSegmElm.selectSingleNode(RpTransfer.rXdU.ConvertReferenceToXDSPath(arrTempFilter(0), False, False)) Is Nothing Then
                arrTempFilter(0) = ""
            End If
            If iXDocDefNd.selectSingleNode("content" & RpTransfer.rXdU.ConvertSimpRefToXDSPath(arrTempFilter(1), False)) Is Nothing Then
                arrTempFilter(1) = ""
            End If

            ' A pair is dropped only when both sides are blank. A pair with one blank side is
            ' still emitted.
            If arrTempFilter(0) <> "" Or arrTempFilter(1) <> "" Then
                Call RpTransfer.rpU.AddStringToArray(arrAddAttrib, arrTempFilter(0) & "=" & RpTransfer.rpU.GetRelRefBetweenGnrl(lkoValStr, arrTempFilter(1)), False, False, False)

                blnStrAddAssignIsEmpty = False

            End If
        Next
        lkoWordStr = ""
        If Not blnOkAddAssign Then lkoWordStr = Join(arrLkoAddsElm, ",")
        ' The result is "path[filter]:element-assignments:pairs". It stays "" when no pair
        ' survived, even if a filter was parsed.
        If Not blnStrAddAssignIsEmpty Then strOut = elemConStr & ":" & lkoWordStr & ":" & Join(arrAddAttrib, ",")
Exit_Function:
        GetLkoAddsAttribStr = strOut

    End Function

    Private Function ReflectInPrintTemp(ByRef objParElmArg As MSXML2.IXMLDOMElement, ByRef strParNameWay As String) As MSXML2.IXMLDOMElement

        'Descrizione: esegue operazioni di prima riflessione sul 
        '             documento RpcPrintTemp

        'Parametri: objParElmArg: oggetto Element principale, o 
        'dell'area, a cui segmwrap fa riferimento
        '           strParNameWay: percorso da fare corrispondere a quello
        'individuato in corrispondenza di objParElmArg

        Dim iXTemplNd As MSXML2.IXMLDOMElement 'Tiene traccia del nodo { template match="document-set..." } 
        'che si va a costruire; corrisponde ai nodi Segmwrap
        Dim objAfterFaceNd As MSXML2.IXMLDOMElement
        Dim objParamNd As MSXML2.IXMLDOMElement
        Dim objContNd As MSXML2.IXMLDOMElement
        Dim objCurrNd As MSXML2.IXMLDOMElement

        ' Every jump to InsertedNewTemplEnd leaves the return value Nothing. Only the full path
        ' reaches the assignment of objCurrNd.
        If objParElmArg Is Nothing Then GoTo InsertedNewTemplEnd

        'Un template match="e[id]" viene creato solo se l'areaè fissata condizionatamente 
        'e quindi il controllo è fatto nella procedura di costruzione dei template per 
        'gli elementi dell'area.

        If AppearIf = "~kwnone" Or AppearIf = "~kwinput" Then GoTo InsertedNewTemplEnd

        'Situiamo il riferimento a iXTemplNd: qui inseriamo
        iXTemplNd = RpTransfer.rpU.InsertElm(objParElmArg.ownerDocument.documentElement, "xsl:template", False, Nothing, "", False)

        ' Both document sets and history documents are matched. With strParNameWay "/x" and Name
        ' "y" this gives "document-set/x/y|history-doc/x/y".
        iXTemplNd.setAttribute("match", "document-set" & strParNameWay & "/" & Name & "|history-doc" & strParNameWay & "/" & Name)

        If SegmentType = "area" Then
            ' The dKeyNo parameter is added only for areas with a child whose appear-if contains
            ' ~fndKey.
            If mobjSegmElm.selectNodes("*[contains(@appear-if, '~fndKey')]").length > 0 Then
                'Prepariamo un xsl:param col nome "dKeyNo" solo in caso di aree con condizioni ~fndKey
                objParamNd = RpTransfer.rpU.InsertXSLParam(iXTemplNd, "dKeyNo", "", False, True)
                Call RpTransfer.rpU.InsertXSLCallTemplate(objParamNd, "getDKeyNo", "", "", "", "", False, False, False)
            End If
        End If

        'Se non sono stati identificati AfterFace(s) nella presente area, si procede 
        '"normalmente"
        'Testo codice XSL aggiuntivo per Apropos condizionalità su progressive numbers nascosti
        iXTemplNd = InsertAproposAppearIfNode(iXTemplNd, False, True, True)


        If BigRichTextElement Then
            RpTransfer.rpU.InsertXSLValueOf(iXTemplNd, ".", False)
            ' For rich text, the label and rich-text divs go into the parent element, not into the
            ' new template.
            objAfterFaceNd = objParElmArg
            objCurrNd = iXTemplNd
        Else

            ' A custom whole-print template replaces all generated content, and the function then
            ' returns Nothing.
            If InsertOwnTemp(iXTemplNd, "whole-print", Nothing) Then GoTo InsertedNewTemplEnd

            If IsItTableFaceArea Then
                'Produciamo il tag Table e header in 'objAfterFaceNd'
                objAfterFaceNd = InsertPrintTabHead(objParElmArg)

                'Subito dopo inseriamo il nodo relativo all'index 
                objCurrNd = RpTransfer.rpU.InsertElm(iXTemplNd, "tr", False, Nothing, "", False)

            Else

                ''Per le tabelle facenti parte della faccia - fuori caso - 
                objAfterFaceNd = objParElmArg

                'Aprire tag di tipo appartenente in base alla concept
                If InTableArea Then
                    objCurrNd = RpTransfer.rpU.InsertElm(iXTemplNd, "td", False, Nothing, "", False)
                Else
                    objCurrNd = InsertCoverElem(iXTemplNd, False, True)
                End If

            End If

            InsertSegmentStyle(objCurrNd, Style, False)

        End If

        If BigRichTextElement Then
            'Prepariamo un "div" contenitore della richText
            objContNd = RpTransfer.rpU.InsertElm(objAfterFaceNd, "div", False, Nothing, "", False)
            InsertSegmentStyle(objContNd, StyleOfLabel, False)
            objContNd.text = Label

            objContNd = RpTransfer.rpU.InsertElm(objAfterFaceNd, "div", False, Nothing, "", False)
            objContNd.setAttribute("id", "richText")

        Else
            ' For a table face this is the table returned by InsertPrintTabHead, so
            ' apply-templates lands inside the table.
            objContNd = objAfterFaceNd

        End If


        'Qui inseriamo la instruction che troverà il template
        objParamNd = RpTransfer.rpU.InsertElm(objContNd, "xsl:apply-templates", False, Nothing, "", False)
        ' Repeatable items flagged deleted='true' are skipped. Items without the attribute are
        ' kept.
        objParamNd.setAttribute("select", Name & IIf(Repeatable, "[@deleted!='true' or not(@deleted)]", ""))

        If BigRichTextElement Then
            GoTo InsertedNewTemplEnd

        ElseIf IsItTableFaceArea Then

            'Si prepara il td del crono da assegnare a ciascun <element>
            objParamNd = RpTransfer.rpU.InsertElm(objCurrNd, "td", False, Nothing, "", False)

            'Si prepara il posizionale
            RpTransfer.rpU.InsertXSLVariable(objParamNd, "rPos", "position()", False, False)

            'Si inserisce il ref. posizionale
            InsertRPosNode(objParamNd, False, False, True)

        ElseIf InTableArea Then
            If Not InsertOwnTemp(objCurrNd, "print", Nothing) Then CreateElemPrintTemp(objCurrNd, False)

        Else 'Else caso aero
            'This is not a table face

            If objCurrNd.nodeName = "span" Then
                If Concept = "left-break" Then
                    'siccome lo span risultato è quello che coinvolge la label, 
                    'ciè che fa da contenitore degli span testuali e ickt
                    If ConceptOfThePrevious <> "block" Then
                        ' No leading break is added after a block sibling.
                        RpTransfer.rpU.InsertElm(objCurrNd, "br", False, Nothing, "", False)
                    End If
                End If
            End If

            If SegmentType = "text" Then

                objParamNd = RpTransfer.rpU.InsertElm(objCurrNd, "span", False, Nothing, "", False)

                objParamNd.text = RpTransfer.rpU.GetAttribute(mobjSegmElm, "content")

            Else
                ''5 - Presenza della Label

                If Not InsertOwnTemp(objCurrNd, "print-label", Nothing) Then

                    Dim areaLev As Short = AreaLevel

                    ' Areas at level 1 or below get a block div, deeper ones an inline span. The
                    ' line breaks below are added only when objCurrNd is a span.
                    objAfterFaceNd = RpTransfer.rpU.InsertElm(objCurrNd, IIf(areaLev <= 1, "div", "span"), False, Nothing, "", False)

                    InsertSegmentStyle(objAfterFaceNd, StyleOfLabel, areaLev <= 1)

                    If LCase(StyleOfLabel) <> "hidden" Then
                        ' A repeatable label is followed by a position reference computed from
                        ' position() at this point.
                        If Repeatable Then

                            '5.1 Preparazione di un progr. posizionale
                            RpTransfer.rpU.InsertXSLVariable(objAfterFaceNd, "rPos", "position()", False, False)

                            If Not InsertALBElems(objAfterFaceNd) Then
                                'Il Label non è referenziato
                                'Posticipare Label x il ref. posiz.
                                'La versione header è già trattata prima
                                RpTransfer.rpU.ApndTextNd(objAfterFaceNd, Label & " ")

                                'Inserire il rif. posiz.
                                InsertRPosNode(objAfterFaceNd, False, True, False)

                            End If

                        Else

                            'Label a livello di variabile
                            RpTransfer.rpU.InsertXSLValueOf(objAfterFaceNd, "$lg_" & Id & "_lbl", False)
                            'Inseriamo uno spazio
                            RpTransfer.rpU.InsertElm(objAfterFaceNd, "xsl:text", False, Nothing, "", False).text = " "

                        End If
                    End If
                End If

                If SegmentType = "element" Then
                    If Not InsertOwnTemp(objCurrNd, "print", Nothing) Then CreateElemPrintTemp(objCurrNd, False)
                End If
            End If

            '9 - chiudiamo lo spazio delle immagini
            If objCurrNd.nodeName = "span" And Concept = "right-break" Then
                ' No trailing break is added before a block sibling.
                If ConceptOfTheNext <> "block" Then
                    RpTransfer.rpU.InsertElm(objCurrNd, "br", False, Nothing, "", False)
                End If
            End If

        End If

        ReflectInPrintTemp = objCurrNd

InsertedNewTemplEnd:

    End Function

    ''' <summary>
    ''' This writes the caption, the table and a thead with one header td per visible element, and
    ''' returns the table.
    ''' </summary>
    Private Function InsertPrintTabHead(ByRef objParElmArg As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        Dim objNewTmpNode As MSXML2.IXMLDOMElement
        Dim strLov As String

        Dim objElmToPrint As MSXML2.IXMLDOMElement
        Dim objTabNd As MSXML2.IXMLDOMElement
        Dim objThNd As MSXML2.IXMLDOMElement
        Dim objTbHdNd As MSXML2.IXMLDOMElement
        Dim objTdNd As MSXML2.IXMLDOMElement
        Dim objSpanNd As MSXML2.IXMLDOMElement

        Dim tdList As MSXML2.IXMLDOMNodeList


        objNewTmpNode = InsertAproposAppearIfNode(objParElmArg, True, True, False)

        '"table-face-caption" viene considerato solo nel payload del tag <RepeatBehaviour>
        If LCase(StyleOfLabel) <> "hidden" Then
            objTabNd = RpTransfer.rpU.InsertElm(objNewTmpNode, "span", False, Nothing, "", False)
            InsertSegmentStyle(objTabNd, StyleOfLabel, False)

            If RpTransfer.rpU.ExistValueWord(RepeatBehaviour, "table-face-caption", False) Then
                objTabNd.text = RpTransfer.rpU.GetWordValue(RepeatBehaviour, "table-face-caption", False)
            Else

                ' lastChild is the span inserted on the previous line, which receives the
                ' localized prefix before the label text.
                RpTransfer.rpU.InsertElm(objTabNd, "span", False, Nothing, "", False).setAttribute("style", "font-weight:lighter")
                objTabNd.lastChild.text = RpTransfer.rpLang("CblvCrpXDSSegment", 2, 5, 1, True, "", False)
                RpTransfer.rpU.ApndTextNd(objTabNd, Label)

            End If
        End If


        'Inseriamo il tag table
        objTabNd = RpTransfer.rpU.InsertElm(objNewTmpNode, "table", False, Nothing, "", False)

        'Intestazione Tabella
        objThNd = RpTransfer.rpU.InsertElm(RpTransfer.rpU.InsertElm(objTabNd, "thead", False, Nothing, "", False), "th", False, Nothing, "", False)

        'Ora apriamo il tag corrispondente al td, che è il <element>, dove è previsto dalle regole STD
        tdList = mobjSegmElm.selectNodes("element[not(@appear-if[.='~kwnone' or .='~kwinput'])]")

        ' Elements whose appear-if is ~kwnone or ~kwinput get no header cell, matching the skip
        ' applied to whole segments.
        For Each objElmToPrint In tdList

            ' Configuration tag
            objTbHdNd = InsertAproposAppearIfNodeForTbHd(objThNd, objElmToPrint)

            objTdNd = RpTransfer.rpU.InsertElm(objTbHdNd, "td", False, Nothing, "", False)

            If Not InsertOwnTemp(objTdNd, "print-label", objElmToPrint) Then
                If LCase(RpTransfer.rpU.GetAttribute(objElmToPrint, "style-of-label")) <> "hidden" Then
                    objSpanNd = RpTransfer.rpU.InsertElm(objTdNd, "span", False, Nothing, "", False)
                    strLov = StyleOfLabelCustom
                    ' Without a custom style, the default element label style with the "_tab"
                    ' suffix is used.
                    If strLov = "" Then strLov = RpTransfer.rpSettings.AppSettings.InitElemStyleOfLabel & "_tab"
                    InsertSegmentStyle(objSpanNd, strLov, False)

                    If RpTransfer.rpU.GetAttribute(objElmToPrint, "d-type") = "bool" Then
                        ' Boolean columns show at most 10 characters of the label.
                        objSpanNd.text = Left(RpTransfer.rpU.GetAttribute(objElmToPrint, "label"), 10)
                    Else
                        objSpanNd.text = RpTransfer.rpU.GetAttribute(objElmToPrint, "label")
                    End If

                End If
            End If
        Next

        InsertPrintTabHead = objTabNd

    End Function

End Class
