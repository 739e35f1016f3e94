Option Compare Text
Option Strict Off
Option Explicit On

Partial Friend Class CblvCmpSpecFuns

	'------- INIZIO - Routines Dichiarazione variabili globali, oggetti globali, gestione errore
	'-------  Variabili globali
	
	'------- FINE - Routines Dichiarazione variabili globali , oggetti globali, gestione errore

	'------- INIZIO - Routines utilizzate per la validazione delle definizioni

    '********************************************************************
    'Procedure:		GetAbsMappToRelRef
    'Input:			Oggetto XML che rappresenta la segmentazione XDS
    '               (objMappToElem)
    'Output:		Stringa contenente la radice assoluta per la
    '               modifica relativa a un mapp-to in un area-in-segment
    'Commenti:		Questa procedura restituisce la radice assoluta del
    '               riferimento relativo a un elemento modificato,
    '               ereditando anche gli elemnti precedenti ereditati
    '               per via indiretta attraverso gli attributi
    '               sec-from del mapp-to
    '********************************************************************
    Private Function GetAbsMappToRelRef(ByRef objMappToElem As MSXML2.IXMLDOMElement) As String
        Dim arrMappToRef() As String
        Dim strMappTo As String
        Dim objFromMappTo As MSXML2.IXMLDOMElement

        GetAbsMappToRelRef = ""

        strMappTo = rpU.GetAttribute(objMappToElem, "ref")

        If strMappTo = "" Then
            Exit Function
        End If

        arrMappToRef = Split(strMappTo, ":", 3)

        If UBound(arrMappToRef) <> 2 Then
            Exit Function
        End If

        If Left(Trim(arrMappToRef(2)), 1) = "." Then
            objFromMappTo = objMappToElem.parentNode.parentNode.selectSingleNode("mapp-to[starts-with(@ref, '" & arrMappToRef(0) & ":" & arrMappToRef(1) & ":')]")

            If objFromMappTo Is Nothing Then
                Exit Function
            End If

            GetAbsMappToRelRef = GetAbsMappToRelRef(objFromMappTo)

            If GetAbsMappToRelRef = "" Then
                Exit Function
            End If

            GetAbsMappToRelRef = GetAbsMappToRelRef & Mid(arrMappToRef(2), 2)
        Else
            GetAbsMappToRelRef = arrMappToRef(2)
        End If
    End Function

    '********************************************************************
    'Procedure:		ReduceMappToChildren
    'Input:			Oggetto XML che rappresenta un segment di una
    '               segmentazione  XDS (objInSegmElm)
    'Commenti:		Questa procedura rimuove tutti gli elementi mapp-to
    '               che non sono dichiarati come validi per tipo di
    '               acquisizione (cioè per mapp-to che non sono descritti
    '               da un mapp-to-app nella definizione del documento)
    '********************************************************************
    Public Sub ReduceMappToChildren(ByRef objInSegmElm As MSXML2.IXMLDOMElement)
        Dim j As Short
        Dim objMappToElems As MSXML2.IXMLDOMNodeList
        objMappToElems = objInSegmElm.selectNodes(".//mapp-to")
        For j = 0 To objMappToElems.length - 1
            If rXdU.GetMappToAppElem(objMappToElems(j), "", "", "", Nothing) Is Nothing Then
                objMappToElems(j).parentNode.removeChild(objMappToElems(j))
            End If
        Next j
    End Sub

    '********************************************************************
    'Procedure:		InheritMappToChildren
    'Input:			Oggetti XML che rappresentano dei segment di una
    '               area-in-segment
    'Output:		Boolean false in caso di errore, true altrimenti
    'Commenti:		Questa procedura eredita i mapp-to presenti nel
    '               segment objInSegmElm figlio diretto del segment
    '               objSegmElm, solo nel caso questi siano dichiarati
    '               come validi nel documento acquisito, ed in caso
    '               tale acquisizione fosse in modalità plurilingue
    '               solo per la lingua attuale
    '********************************************************************
    Public Function InheritMappToChildren(ByRef objFromSegmElm As MSXML2.IXMLDOMElement, ByRef objToSegmElm As MSXML2.IXMLDOMElement) As Boolean '08-04-05
        Dim objAreaMappToElems As MSXML2.IXMLDOMNodeList
        Dim objMappToElems As MSXML2.IXMLDOMNodeList
        Dim objAreaMappToElem As MSXML2.IXMLDOMElement
        Dim objMappToElem As MSXML2.IXMLDOMElement
        Dim objMappToAppParentElem As MSXML2.IXMLDOMElement
        Dim arrMappToRef() As String
        Dim arrValidMapptoRefs() As String
        Dim arrValidMapptoPurposes() As String
        Dim arrPurposeListToSearchFor() As String
        Dim strMappToRef As String
        Dim strMappToDescr As String
        Dim objMappToDefElem As MSXML2.IXMLDOMElement
        Dim strValidMapptoRefsFilter As String
        Dim objMappToAppElem As MSXML2.IXMLDOMElement
        Dim objSegmentDefNode As MSXML2.IXMLDOMNode 'rpDef.XML

        ReDim arrPurposeListToSearchFor(-1)
        ReDim arrValidMapptoRefs(-1) '05-09-05
        ReDim arrValidMapptoPurposes(-1) '26-09-05

        strValidMapptoRefsFilter = ""

        If objFromSegmElm Is Nothing Or objToSegmElm Is Nothing Then
            strMappToDescr = RpTransfer.rpLang("CblvCmpSpecFuns", 14, 8, 1, False, "", False)
            GoTo errorHandling
        End If

        'recupero tutti gli elementi mapp-to figli diretti del segment obiettivo
        objAreaMappToElems = objFromSegmElm.selectNodes("mapp-to")

        If objAreaMappToElems.length = 0 Then 'se non ci sono, esco
            InheritMappToChildren = True
            Exit Function
        End If

        objSegmentDefNode = rXdU.GetOwnerDefNode(objToSegmElm, False)
        'recupero l'elemento delle definizioni che descrive il segment obiettivo/document per verificare
        'se quest'ultimo è un document
        objMappToDefElem = objSegmentDefNode
        If objMappToDefElem Is Nothing Then
            strMappToDescr = RpTransfer.rpLang("CblvCmpSpecFuns", 14, 9, 1, False, "", False)
            GoTo errorHandling
        End If

        '26-09-05 uso il nome dell'elemento definizione e non il nome dell'elemento dati
        '08-11-11
        If objMappToDefElem.nodeName = "DocumentDef" Then
            'se lo è cerco anzitutto tutti gli elementi mapp-to-app che dichiarano un purpose.
            'Per gli elementi trovati raccolgo i TAG NAME (cioè i mapp-to ref) a cui essi si riferiscono
            'e i rispettivi purpose
            'inoltre raccolgo anche i target-application e i target-document
            'nell'arraio delle referenziate valide
            objAreaMappToElems = objMappToDefElem.selectNodes("mapp-to-app[@purpose[.!='']]")
            For Each objMappToElem In objAreaMappToElems
                Call rpU.AddStringToArray(arrValidMapptoPurposes, ":" & objMappToElem.getAttribute("purpose") + ":", False, False, False)
                Call rpU.AddStringToArray(arrValidMapptoRefs, rpU.GetAttribute(objMappToElem, "application") & ":" & rpU.GetAttribute(objMappToElem, "document") & ":", False, False, False)
                Call rpU.AddStringToArray(arrPurposeListToSearchFor, rpU.GetAttribute(objMappToElem, "application") & "::", False, False, False)
            Next
            'se non ci sono elementi mapp-to-app termino subito
            If objAreaMappToElems.length = 0 Then
                InheritMappToChildren = True
                Exit Function
            End If
            'pre filtro validi
            strValidMapptoRefsFilter = " and (" & _
                "(starts-with(@ref, '" & Join(arrValidMapptoPurposes, "') or starts-with(@ref, '") & "')) " & _
                "or " & _
                "(starts-with(@ref, '" & Join(arrValidMapptoRefs, "') or starts-with(@ref, '") & "')) " & _
                "or " & _
                "(starts-with(@ref, '" & Join(arrPurposeListToSearchFor, "') or starts-with(@ref, '") & "'))" & _
                ")"
        End If

        'Qui è come se considerassimo una serie di mapp-to virtuali provenienti
        'dal segment figlio del segment oggetto che sono quelli complessivamente
        'motivati da tutti i mapp-to-app del tipo di acquisizione individuato da objMappToElem
        'filtro solo quelli che mi sono validi a priori
        objAreaMappToElems = objFromSegmElm.selectNodes("mapp-to[@ref[.!='']" & strValidMapptoRefsFilter & "]")
        'recupero gli elementi mapp-to figli diretti del segment da acquisire
        objMappToElems = objToSegmElm.selectNodes("mapp-to[@ref[.!='']]")
        If objAreaMappToElems.length = 0 Then
        Else
            If (objMappToElems.length = 0 And objMappToDefElem.nodeName <> "DocumentDef") Then '26-02-04
                '08-11-11
                For Each objAreaMappToElem In objAreaMappToElems
                    objToSegmElm.appendChild(objAreaMappToElem.cloneNode(True))
                Next
            Else
                'recupero l'elemento parent container dei mapp-to-app nella definizione che
                'definiscono i tipi di acquisizione, zona di applicabilità dell'ereditarietà
                'degli elementi mapp-to
                objMappToAppParentElem = rXdU.GetMappToAppParentElem(objFromSegmElm)
                If objMappToAppParentElem Is Nothing Then
                    strMappToDescr = RpTransfer.rpLang("CblvCmpSpecFuns", 14, 10, 1, False, "", False)
                    GoTo errorHandling
                End If
                For Each objMappToElem In objAreaMappToElems
                    'recupero l'attributo ref
                    strMappToRef = Trim(rpU.GetAttribute(objMappToElem, "ref"))
                    If strMappToRef = "" Then
                        strMappToDescr = RpTransfer.rpLang("CblvCmpSpecFuns", 14, 11, 1, False, "", False)
                        GoTo errorHandling
                    End If
                    'controllo che l'attributo ref di tipo RelativeRef sia nella forma
                    '<relative-ref>:<absolute-ref> (dove <absolute-ref> non puo' essere
                    'un URI esterno, referenzia cioe' una risorsa all'intenro del
                    'documento TradEditor
                    arrMappToRef = Split(objMappToElem.getAttribute("ref"), ":", 3)
                    If UBound(arrMappToRef) <> 2 Then
                        strMappToDescr = RpTransfer.rpLang("CblvCmpSpecFuns", 14, 12, 1, False, "", False)
                        GoTo errorHandling
                    End If
                    If arrMappToRef(0) = "" And arrMappToRef(1) = "" Then
                        strMappToDescr = RpTransfer.rpLang("CblvCmpSpecFuns", 14, 13, 1, False, "", False)
                        GoTo errorHandling
                    End If
                    'ricavo <absolute-ref>
                    strMappToDescr = Trim(IIf(arrMappToRef(0) = "", arrMappToRef(1), ""))
                    If strMappToDescr <> "" Then
                        'recupero il descrittore <application>::<document> che individua il
                        'mapp-to nella zona di applicabilità, se esiste, altrimenti termino
                        'con errore
                        strMappToRef = rXdU.GetMappAppAndDocNames(objMappToElem, objMappToAppParentElem)
                        If strMappToRef = "" Then
                            strMappToDescr = RpTransfer.rpLang("CblvCmpSpecFuns", 14, 14, 1, False, "", False) _
                                & rpU.GetAttribute(objMappToElem, "ref") _
                                & RpTransfer.rpLang("CblvCmpSpecFuns", 14, 14, 2, False, "", False) _
                                & strMappToDescr _
                                & RpTransfer.rpLang("CblvCmpSpecFuns", 14, 14, 3, False, "", False) _
                                & RpTransfer.rpLang("CblvCmpSpecFuns", 14, 14, 4, False, "", False)
                            GoTo errorHandling
                        End If
                        'recupero il mapp-to-app corrispondente
                        objMappToAppElem = objMappToDefElem.selectSingleNode( _
                            "mapp-to-app[@application='" & Replace(strMappToRef, ":", "' and @document='") & "'" _
                                & IIf(strMappToDescr = "", "", " and @purpose='" & strMappToDescr & "'") _
                            & "]")
                    Else
                        'se non esiste l'attributo <absolute-ref>>del mapp-to, siamo nel caso di un mapp-to relativo
                        'e quindi recupero il rispettivo elemento mapp-to-app
                        objMappToAppElem = rXdU.GetMappToAppElem(objMappToDefElem, "", arrMappToRef(0), arrMappToRef(1), objMappToDefElem)
                    End If
                    If Not objMappToAppElem Is Nothing Then
                        objToSegmElm.appendChild(objMappToElem.cloneNode(True))
                    End If
                Next
            End If
        End If

        InheritMappToChildren = True

        Exit Function
errorHandling:
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 15, 1, 1, False, "", False) & strMappToDescr & vbNewLine & RpTransfer.rpLang("CblvCmpSpecFuns", 15, 1, 2, False, "", False) & rXdU.GetSegmentWayInXDS(objFromSegmElm)
            .Number = 237
            .ProcedureName = "InheritMappToChildren"
        End With

    End Function

    '********************************************************************
    'Procedure:		CheckModificationElements
    'Input:			Elemento XML contenente i metadati (objSegmentElem)
    '               di una unità documentale crea a partire dal formato
    '               C1-Doc
    'Output:		Boolean false in caso di errore ed elemento XML
    '               contenente i metadati validati (objSegmentElem)
    'Commenti:		Questa procedura controlla la validità della
    '               sintassi di selezione nel suo complesso il valore
    '               dell'attributo i valori degli attributi
    'Data:			17-03-04
    'Mod:			02-03-05 :aggiustamento il controllo della sintassi
    '                       che ora e' affidato a ValSelectSyntax(objSelectAttr)
    'Mod:           08-03-05: gestione security repository in modifica
    '*********************************************************************

    Public Function CheckModificationElements(ByRef objSegmentElem As MSXML2.IXMLDOMElement) As Boolean '10-02-04
        Dim objModificationElems As MSXML2.IXMLDOMNodeList
        Dim objParamElems As MSXML2.IXMLDOMNodeList
        Dim objModificationElem As MSXML2.IXMLDOMElement
        Dim objParamElem As MSXML2.IXMLDOMElement
        Dim strSelect As String
        Dim bSelectIsGeneral As Boolean
        Dim bSyncXDS As Boolean
        Dim cmsSegment As Boolean

        '3003-06
        Dim strRef As String

        If objSegmentElem Is Nothing Then Exit Function

        objModificationElems = objSegmentElem.selectNodes("modification")

        'controllo attributi elementi modification
        On Error GoTo errorHandling
        For Each objModificationElem In objModificationElems
            'controllo il valore dell'attributo range
            On Error GoTo errorHandling
            rpU.SetFullAttribute(objModificationElem, "range", CreateStrRange(objModificationElem), False, True, 0)
            If Not rpU.IsItValidQName(rpU.GetAttribute(objModificationElem, "name"), False, False, False) Then
                Err.Raise(1, , RpTransfer.rpLang("CblvCmpSpecFuns", 12, 12, 2, False, "", False))
            End If

            'controllo il rispetto della gerarchia della sicurezza SecrecyLev + Section
            rpU.SetFullAttribute(objModificationElem, "secrecy-lev", _
                CreateStrSecrecyLev(rpU.GetAttribute(objSegmentElem, "secrecy-lev"), _
                rpU.GetAttribute(objModificationElem, "secrecy-lev"), _
                    rpSettings.AppSettings.InitDocumentSecrecyLev, "", "", ""), False, False, 0)


            rpU.SetFullAttribute(objModificationElem, "section", _
                CreateStrSection(rpU.GetAttribute(objSegmentElem, "section"), _
                    rpU.GetAttribute(objModificationElem, "section"), rpSettings.AppSettings.InitDocumentSection, _
                    rpU.GetAttribute(objModificationElem, "secrecy-lev"), "", "", "", False, _
                    "", "", "", ""), False, False, 0)

            If mobjError.Number <> 0 Then
                Exit Function
            End If

            'controllo il rispetto della gerarchia della sicurezza ReleaseLev + ReleaseSection
            rpU.SetFullAttribute(objModificationElem, "release-level", _
                CreateStrSecrecyLev("", rpU.GetAttribute(objModificationElem, "release-level"), "", "", "", ""), False, False, 0)

            rpU.SetFullAttribute(objModificationElem, "release-section", _
                CreateStrSection("", rpU.GetAttribute(objModificationElem, "release-section"), "", _
                    rpU.GetAttribute(objModificationElem, "release-level"), "", "", "", False, _
                    "", "", "", ""), False, False, 0)
            If mobjError.Number <> 0 Then
                Exit Function
            End If


            'elenco dei parametri (elementi param) della modifica

            '25-09-03 errore sul DTD fraintendimento......
            objParamElems = objModificationElem.selectNodes("param")

            'controllo attributi elementi object
            For Each objParamElem In objParamElems
                If Not rpU.IsItValidQName(rpU.GetAttribute(objParamElem, "name"), False, False, False) Then
                    Err.Raise(1, , RpTransfer.rpLang("CblvCmpSpecFuns", 12, 15, 1, False, "", False) & " " & objParamElem.selectNodes("preceding-sibling::param").length + 1)
                End If

                '****** INIZIO - Controllo SELECT *****************

                'recupero attributo SELECT dell'elemento PARAM
                strSelect = rpU.GetAttribute(objParamElem, "select")

                'se l'attributo Select e' stato definito controllo i parametri
                'cosi' definiti di default un parametro e' di tipo ingresso
                If strSelect <> ("") Then
                    If rpU.GetAttribute(objParamElem, "value") <> ("") Then
                        Err.Raise(1, , RpTransfer.rpLang("CblvCmpSpecFuns", 12, 16, 1, False, "", False))
                    End If


                    '****** INIZIO - Controllo SELECT *****************

                    'controllo la correttezza della sintassi della select
                    'riscrittura della parte di codice inserita nella presente
                    'subroutine per creare la routine ValSelectSyntax
                    'in clsXDSutilities
                    'Mod: 02-03-05

                    '25-05-05
                    objParamElem.setAttribute("select", PrepareExpression(rpU.GetAttribute(objParamElem, "select"), bSelectIsGeneral, bSyncXDS, objSegmentElem, "select", "", "", "", "", False, "", False, "", False, False, False, False, False, False, "", False))
                    If mobjError.Number <> 0 Then
                        mobjError.Description = RpTransfer.rpLang("CblvCmpSpecFuns", 12, 12, 1, False, "", False) & " " & mobjError.Description
                        Exit Function
                    End If

                    '****** FINE - Controllo SELECT *****************

                Else 'esegue il controllo nel caso in cui la stringa select non sia specificata
                    '25-05-05
                    objParamElem.setAttribute("value", rpU.GetAttribute(objParamElem, "value"))
                End If

            Next objParamElem


        Next objModificationElem

        CheckModificationElements = True
        On Error GoTo 0
        Exit Function
        '25-09-03


errorHandling:
        '09-09-04
        With mobjError
            .ClassName = "CblvCmpSpecFuns"
            .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 12, 12, 1, False, "", False) & Err.Description
            .Number = 236
            .Reference = rXdU.GetSegmentWayInXDS(objSegmentElem)
            .ProcedureName = "CheckModificationElements"
        End With
        '09-09-04

        On Error GoTo 0

    End Function

    '********************************************************************
    'Procedure:		CreateStrRange
    'Input:			Elemento XML contenente i metadati (objModifElm)
    '               della modifica
    'Output:		Stringa contenente il valore dell'attributo range
    'Commenti:		Questa procedura controlla la validità del
    '               valore dell'attributo rangein un segmento della
    '               segmentazione XDS a partire dal formato
    '********************************************************************
    Public Function CreateStrRange(ByRef objModifElm As MSXML2.IXMLDOMElement) As String
        Dim arrRanges() As String
        Dim arrRange() As String
        Dim bPreview As Boolean
        Dim bHeader As Boolean
        Dim bForm As Boolean
        Dim lngInd As Long


        bPreview = False
        bHeader = False
        bForm = False

        CreateStrRange = LCase(Trim(rpU.GetAttribute(objModifElm, "range")))

        If CreateStrRange = "" Then
            Err.Raise(1, , RpTransfer.rpLang("CblvCmpSpecFuns", 12, 13, 1, False, "", False))
        End If

        arrRanges = Split(CreateStrRange, ";")

        CreateStrRange = ""

        For lngInd = 0 To UBound(arrRanges)
            arrRanges(lngInd) = Trim(arrRanges(lngInd))
            If arrRanges(lngInd) = "" Then
                If lngInd < UBound(arrRanges) Then
                    GoTo errorHandling
                Else
                    Exit For
                End If
            Else
                arrRange = Split(arrRanges(lngInd), ":")
                If UBound(arrRange) = 1 Then
                    arrRange(0) = Trim(arrRange(0))
                    arrRange(1) = Trim(arrRange(1))

                    If arrRange(1) = "true" Or _
                        arrRange(1) = "yes" Then
                        arrRange(1) = "true"
                    ElseIf arrRange(1) = "false" Or _
                        arrRange(1) = "no" Then
                        arrRange(1) = "false"
                    End If
                    Select Case arrRange(0)
                        Case "form"
                            If bForm Then
                                GoTo errorHandling
                            Else
                                bForm = (arrRange(1) = "true")
                            End If
                        Case "preview"
                            If bPreview Then
                                GoTo errorHandling
                            Else
                                bPreview = (arrRange(1) = "true")
                            End If
                        Case "header"
                            If bHeader Then
                                GoTo errorHandling
                            Else
                                bHeader = (arrRange(1) = "true")
                            End If
                        Case Else
                            GoTo errorHandling
                    End Select
                Else
                    GoTo errorHandling
                End If
                CreateStrRange = CreateStrRange & Join(arrRange, ":") & ";"
            End If
        Next
               
        Exit Function

errorHandling:
        Err.Raise(1, , RpTransfer.rpLang("CblvCmpSpecFuns", 12, 14, 1, False, "", False))

    End Function

    '********************************************************************
    'Procedure:		CreateStrSwitchByElem
    'Input:			Elemento XML contenente i metadati (objAreaElm)
    '               dell'area
    'Output:		Stringa contenente il valore dell'attributo select
    'Commenti:		Questa procedura controlla la validità del
    '               valore dell'attributo switch-by-element in
    '               un'area contenentei metadati
    'Data:			02-08-04
    'mod:           05-04-05:corretto l'errore per cui non sono asse-
    '               gnate selezioni multiple
    '********************************************************************
    Public Function CreateStrSwitchByElem(ByRef objAreaElm As MSXML2.IXMLDOMElement) As String
        Dim strSBE As String
        Dim objBoolElem As MSXML2.IXMLDOMElement

        CreateStrSwitchByElem = ""

        strSBE = Trim(rpU.GetAttribute(objAreaElm, "switch-by-element"))

        If strSBE = "" Then
            Exit Function
        End If
        'caso relativo
        If Left(strSBE, 1) = "/" Then
            strSBE = rpU.GetRelRefBetweenGnrl(rXdU.GetSegmentReferenceInDocument(objAreaElm), strSBE)
        End If


        If Left(strSBE, 1) <> "." Then
            strSBE = "./" & strSBE 'creo riferimento relativo a partire dalla referenza assoluta
        End If

        'cerco ora tutti gli elementi boolean figli diretti dell'area
        '(<element data="\boolean">) che hanno come riferimento assoluto <ref sbe>
        Try
            objBoolElem = objAreaElm.selectSingleNode(rXdU.ConvertReferenceToXDSPath(strSBE, False, False))

            If objBoolElem Is Nothing Then
                'errore
                Err.Raise(0)
            ElseIf objBoolElem.nodeName <> "element" Then
                'errore
                Err.Raise(0)
            ElseIf rpU.GetWordValue(objBoolElem.getAttribute("data"), "type", False) <> "boolean" Then
                'controllo la presenza di eventuali elementi select/option figli
                If objBoolElem.selectNodes("select/option").length = 0 Then
                    'errore
                    Err.Raise(0)
                End If
            End If
            objBoolElem.setAttribute("appear-if", "~kwnone")
            objBoolElem.setAttribute("sbe-manager", "true")
        Catch ex As Exception
            With mobjError
                .ClassName = "CblvCmpSpecFuns"
                .Description = RpTransfer.rpLang("CblvCmpSpecFuns", 18, 12, 1, False, "", False)
                .ProcedureName = "CreateStrSwitchByElem"
                .Number = 557
            End With
            Exit Function
        End Try

        CreateStrSwitchByElem = strSBE
    End Function


	'------- FINE - Routines utilizzate per la validazione delle definizioni
End Class
