' Generates a form from one document definition: JavaScript read and fill functions built from its
' XML, markup reflected from its content segments, and the saved data text. CreateForm must run
' first, because it stores the document that every private helper reads through mobjDocument.
' SetAsNew opens the data text and fills its placeholders, and the script builders call one
' another recursively. Each content segment after the first then reflects into the HTML working
' element, and CloseStringsAndSave writes the outputs. Any failing collaborator's error is copied
' into mobjError and stops further work. Option Compare Text makes every = and Left(...) =
' comparison below case-insensitive.
Option Compare Text

''' <summary>
''' Holds no state beyond one document, its data text and an error object, so each instance serves a
''' single CreateForm call.
''' </summary>
Friend Class CblvCrpDocForm
    ''' <summary>
    ''' Set only by CreateForm. The helpers dereference it without checks, so none of them work
    ''' before CreateForm has run.
    ''' </summary>
    Private mobjDocument As CblvCrpDocEnclosure
    ''' <summary>
    ''' Data text with ## placeholders. SetAsNew opens and fills it, CloseStringsAndSave fills
    ''' ##docScripts## and saves it.
    ''' </summary>
    Private mobjDatForm As New CdatTXT
    ''' <summary>
    ''' Receives the RpError of whichever collaborator failed first. The same object is returned by
    ''' RpError.
    ''' </summary>
    Private mobjError As New CError

' Vytváøí formuláø z dokladu
    Public Sub CreateForm(ByRef objDocument As CblvCrpDocEnclosure)
        ' Order matters: the working element is fetched before the data text is opened, every
        ' segment writes into it, and saving happens only after all segments and the x_common call
        ' are in place.
        Dim objDocWorkElem As MSXML2.IXMLDOMElement
        Dim objXdsSegment As CblvCrpXDSSegment
        Dim intSegmIndex As Short

' Nastavuje tagy, založí datový soubor.
        mobjDocument = objDocument
        ' The single element every ReflectInForm call and the x_common apply-templates call write
        ' into.
        objDocWorkElem = mobjDocument.EstablishHTMLReadTempMainNd
        ' On failure SetAsNew has already copied the error, so returning here leaves no segment
        ' reflected and nothing saved.
        If Not SetAsNew() Then Return
' Smyèkou prochází všechny segmenty.
        ' Index 0 is x_common, which the compile puts first in content; it is applied once after the loop.
        For intSegmIndex = 1 To objDocument.FormMainAreaNodeList.length - 1
            ' A fresh segment object per iteration, so no state from an earlier segment leaks into
            ' the next. When the node list has one item or none, the loop body never runs.
            objXdsSegment = New CblvCrpXDSSegment
            ' The list item is cast to an element, so the list is expected to hold elements only.
            objXdsSegment.SetContent(CType(objDocument.FormMainAreaNodeList(intSegmIndex), MSXML2.IXMLDOMElement))

            With objXdsSegment
' Funkce ReflectInForm extrahuje z CXDSSegment všechny požadované elementy a pøenese je do cílového
' formuláøe.
' Pokud nastane chyba: vrací funkce False a chybová promìnná této funkce je pøedána do RpError.
                If .ReflectInForm _
                 (0, _
                  objDocument, _
                  False, _
                  False, _
                  objDocWorkElem, _
                  "", _
                  Nothing) _
                Then
                    ' Jedná se o úspìšný konec ReflectInForm
                Else
                    ' The first failing segment aborts everything: later segments, the x_common
                    ' call and the save are all skipped, and the caller must read RpError to
                    ' notice.
                    mobjError.AdoptContent(objXdsSegment.RpError)
                    Exit Sub
                End If
            End With
        Next

        With objDocument
' Vkládá do hlavní oblasti volání šablony x_common
            rpU.InsertElm(objDocWorkElem, "xsl:apply-templates", False, Nothing, "", False). _
                setAttribute("select", "x_common")

' Doplòuje datový text formuláøe.
            CloseStringsAndSave()
        End With
    End Sub

' Zaèíná datový text nového souboru (pro rùzné konfigurace).
    Private Function SetAsNew() As Boolean
        ' Returns True only when the data text was opened and every placeholder replaced. The
        ' error branch leaves the function at its default False.
        Dim strViewIsDoc As String
        
' V pøíslušném podadresáøi vytvoøí dat. soubor <form_name>.wht
        If Not mobjDatForm.SetAsNew("form", mobjDocument.DocRoleSubFolder, mobjDocument.Name, "") Then
            ' The data text's own error is copied so the caller can report why the file could not
            ' be started.
            mobjError.AdoptContent(mobjDatForm.RpError)
        Else
' Do Header-u vloží ¨view-of¨.
            strViewIsDoc = IIf(mobjDocument.DocDefNode.selectNodes _
                ("/XDS/Final_Definitions/Definition_Group/DocumentDef[view-of='" & mobjDocument.DBName & "']").length = 0, _
                "false", "true")
            ' ##docProperties## becomes a comma-separated argument list. Name, label, short name
            ' and view-of are in single quotes, and the access flag is true only for Access
            ' "read-only". The last value is strViewIsDoc, unquoted: "true" when some DocumentDef
            ' under Final_Definitions has a view-of child equal to this document's DBName,
            ' otherwise "false". Example: Name a, Label B, Short c, Access read-only, ViewOf
            ' empty, no viewers gives 'a', 'B', 'c', true, '', false.
            With mobjDatForm
                ' Vytvoøí dokladové proprties
                .ReplaceText("##docProperties##", _
                    "'" & mobjDocument.Name & "', '" & mobjDocument.Label & "', '" & mobjDocument.Short_Renamed _
                    & "', " & IIf(mobjDocument.Access = "read-only", "true", "false" _
                    ) & ", '" & mobjDocument.ViewOf & "', " _
                    & strViewIsDoc)

                ' Vkládá tag pro generator.
                .ReplaceText("##generator##", rpData.Caption & " " & rpData.Version)

                ' Zadání šíøky v <form>
                .ReplaceText("##formWidth##", CType(mobjDocument.FormWidth, String))
                ' Vkládá tag pro ikonu.
                .ReplaceText("##docIcon##", mobjDocument.Icon)
                ' Tag pro Label
                .ReplaceText("##docLabel##", mobjDocument.Label)
                ' Tag pro barvu
                .ReplaceText("##docColor##", mobjDocument.Color)
                ' Vkládá volání select skriptù
                .ReplaceText("##selectScripts##", CreateSelectScripts)
                ' Vkládá specifikaèní skripty
                .ReplaceText("##specifScripts##", CreateSpecificScripts)
            End With
            ' The only place the function becomes True.
            SetAsNew = True
        End If
    End Function

' Uzavírá datové stringy, ukládá datový text
    Private Sub CloseStringsAndSave()
' Doplòuje text v datové promìnné ##docScripts##.
        mobjDatForm.ReplaceText("##docScripts##", _
         mobjDocument.FormScripts)

        ' ##docScripts## is replaced before saving so it is part of the saved text. The three
        ' saves run in sequence, each only if the one before succeeded: data text, then HTML temp
        ' document, then the language temp documents. The first failure's error is kept.
        With mobjDatForm
' Uložení wht zdroje
            If Not .Save("", "", "", "", "", "") Then
                mobjError.AdoptContent(mobjDatForm.RpError)
            Else
' Uložení HTML zdroje
                If Not mobjDocument.SaveHTMLReadTempDoc Then
                    mobjError.AdoptContent(mobjDocument.RpError)
                Else
                    If Not mobjDocument.SaveHTMLReadLangTempDocs Then
                        mobjError.AdoptContent(mobjDocument.RpError)
                    End If
                End If
            End If
        End With
    End Sub
' Code pro tlaèítkové akce (nepoužívá se)
    Private Function CreateDocActionsButtons() As String
        ' Builds one BUTTON per button-triggered action, each calling udoc.driv.runActn with the
        ' action's file-name and showing its label. An empty document yields an empty string.
        CreateDocActionsButtons = ""
        Dim nodeDocActionSet As MSXML2.IXMLDOMNodeList
        Dim ndActionElem As MSXML2.IXMLDOMElement, strDescr As String
        CreateDocActionsButtons = ""

        ' Only actions whose match attribute is empty or absent qualify, so actions bound to a
        ' particular match get no page button.
        nodeDocActionSet = mobjDocument.DocDefNode.selectNodes("./cba/action[@trigger='button' and (@match='' or not(@match))]")
        For Each ndActionElem In nodeDocActionSet
            strDescr = Trim(ndActionElem.getAttribute("descr"))
            ' A description that is blank after trimming falls back to the application's default
            ' action description, so the title is never empty.
            If strDescr = "" Then strDescr = rpSettings.AppSettings.InitActionDesc
            CreateDocActionsButtons = CreateDocActionsButtons _
                & "<BUTTON class=""pagebutton"" onclick=""udoc.driv.runActn('" _
             & ndActionElem.getAttribute("file-name") _
             & "',null)"" title=""" & strDescr & """ onmouseover=""onPgMnOver(this)"" onmouseout=""onPgMnOut(this)""" _
             & "><IMG src='/images{$gNoP}/runaction.png' align='absbottom' />" & ndActionElem.getAttribute("label") & "</BUTTON>"
        Next
        Return CreateDocActionsButtons
    End Function
' Pro každý Select vytvoøí skripty pro èitení dat.
    Private Function CreateSelectScripts() As String
        ' Concatenates one Select function per content element whose select-node is select or
        ' both. The result is empty when there are none, otherwise it starts with a line break so
        ' it begins on a new line in the header.
        Dim nodeSelectElementSet As MSXML2.IXMLDOMNodeList, nodeSelectElement As MSXML2.IXMLDOMElement

        CreateSelectScripts = ""
        nodeSelectElementSet = (mobjDocument.DocDefNode.selectNodes _
         ("./content//*[@select-node='select' or @select-node='both']"))
        If nodeSelectElementSet.length = 0 Then
' Žádný data-select ani select-specify both
        Else
            CreateSelectScripts = vbCrLf
        End If
        For Each nodeSelectElement In nodeSelectElementSet
' Pro každý element uloží hodnotu.
            CreateSelectScripts = CreateSelectScripts & Me.CreateSelectScript(nodeSelectElement)
        Next
        Return CreateSelectScripts
    End Function

' Vytvoøí èítací skripty v <header> formuláøe pro select a pseudoselect.
    Private Function CreateSelectScript(ByRef objSelectNdElement As MSXML2.IXMLDOMElement, _
      Optional ByRef blnPseudoSelect As Boolean = False, _
      Optional ByRef objFdkSelNdElem As MSXML2.IXMLDOMElement = Nothing, _
      Optional ByRef intPsIndex As Short = 0) As String
        ' Emits one JavaScript function as text: Select_N(oSelNode, oSrcRootNd), or
        ' PseudoSelect_N_k when blnPseudoSelect is set. Its body does the following: a null guard;
        ' one read row per element of this select; key marking; clearing of earlier user repeats;
        ' Specify calls; pseudo-select calls. Pseudo functions generated recursively are appended
        ' after the closing brace, so they become sibling functions. Example: select-num 3 gives
        ' function Select_3, and pseudo index 2 gives PseudoSelect_3_2.
        Dim nodeSelectElementSet As MSXML2.IXMLDOMNodeList, nodeSelectElement As MSXML2.IXMLDOMElement
        Dim nodeSpecificElementSet As MSXML2.IXMLDOMNodeList, nodeSpecificElement As MSXML2.IXMLDOMElement
        Dim nodeFdkCountSet As MSXML2.IXMLDOMNodeList, nodeFdkCount As MSXML2.IXMLDOMElement
        Dim nodeSpecifRepeatSet As MSXML2.IXMLDOMNodeList, nodeSpecifRepeat As MSXML2.IXMLDOMElement
        Dim strPseudoScript As String, strPseudoSelNodeName As String
        Dim strSelectRef As String, strSpecRef As String, strSelectNum As String
        Dim strCreateSelectScript As String, intPsCount As Short

        strPseudoScript = ""
        ' select-num ties together the select node, the elements it reads and the pseudo-select
        ' names.
        strSelectNum = CType(objSelectNdElement.getAttribute("select-num"), String)
        ' This reference is the prefix stripped from descendant references to turn them into paths
        ' relative to oSelNode.
        strSelectRef = rXdU.GetSegmentReferenceInDocument(objSelectNdElement)

' Hlavièka objektu bez specifikaèních segmentù
        If blnPseudoSelect Then
            strCreateSelectScript = "function PseudoSelect_" & strSelectNum & "_" & CType(intPsIndex, String) & "(oSelNode, oSrcRootNd){" & vbCrLf
        Else
            strCreateSelectScript = "function Select_" & strSelectNum & "(oSelNode, oSrcRootNd){" & vbCrLf
        End If
        ' A null oSelNode makes the generated function return before touching any node.
        strCreateSelectScript = strCreateSelectScript & "   if (oSelNode == null) return" & vbCrLf
        If blnPseudoSelect Then strCreateSelectScript = strCreateSelectScript & "   beforePsSelect(oSelNode)" & vbCrLf
        ' Picks elements of this select that are not specified (no specific-num) and not inside or
        ' being a repeat='depend' segment. Those elements are filled by the Specify functions
        ' instead.
        nodeSelectElementSet = objSelectNdElement.selectNodes(".//element[" _
          & "@select-num='" & strSelectNum & "' and " _
          & "not(@specific-num) and " _
          & "not(ancestor-or-self::*[@repeat='depend'])]")
        ' When the select node is itself an element, it reads its own value first, ahead of its
        ' descendants.
        If objSelectNdElement.nodeName = "element" Then
            strCreateSelectScript = strCreateSelectScript & CreateSelReadElemScrRow(objSelectNdElement, objSelectNdElement, strSelectRef)
        End If
        For Each nodeSelectElement In nodeSelectElementSet
            strCreateSelectScript = strCreateSelectScript & CreateSelReadElemScrRow(objSelectNdElement, nodeSelectElement, strSelectRef)
        Next
        ' Oznacuje vodiciho s poznacenym npz
        If Not blnPseudoSelect Then
            ' Only a real select marks the node: fdk from the source root's dkey, change-key true
            ' and kchangcnt 1. Pseudo selects skip this.
            strCreateSelectScript = strCreateSelectScript & "   oSelNode.setAttribute('fdk', oSrcRootNd.getAttribute('dkey'))" & vbCrLf
            strCreateSelectScript = strCreateSelectScript & "   oSelNode.setAttribute('change-key', 'true')" & vbCrLf
            strCreateSelectScript = strCreateSelectScript & "   oSelNode.setAttribute('kchangcnt', '1')" & vbCrLf
        End If

' Mazani drivejsich opakovani
        nodeSpecifRepeatSet = objSelectNdElement.selectNodes( _
         "./*[@select-num='" & strSelectNum & "' and " & _
         "@select-node='specify' and " & _
         "not(contains(@specific-num,'_')) and " & _
         "@repeat='user']")
        ' Each direct user-repeat specify child without '_' in specific-num gets an rmvNxtReps
        ' call on its relative path.
        For Each nodeSpecifRepeat In nodeSpecifRepeatSet
            strSpecRef = rXdU.GetSegmentReferenceInDocument(nodeSpecifRepeat)
            ' Keeps the part after the select reference and prefixes a dot. Example: select
            ' "/a/b", child "/a/b/c" gives Mid from position 5 = "/c", so "./c".
            strSpecRef = "." & Mid(strSpecRef, Len(strSelectRef) + 1)
            strCreateSelectScript = strCreateSelectScript & "   svcObj.rmvNxtReps(oSelNode.selectNodes('" _
               & strSpecRef & "'))" & vbCrLf
        Next
' Pokud je select-node = both nebo je-li blnPseudo = True a select-node = specify, vola samostatny script pro specify
        If rpU.GetAttribute(objSelectNdElement, "select-node") = "both" Or _
         blnPseudoSelect And rpU.GetAttribute(objSelectNdElement, "select-node") = "specify" Then
            ' And binds tighter than Or in VB, so this runs for select-node both, or for a pseudo
            ' select whose node is specify. Passing True addresses the select node itself as '.'.
            strCreateSelectScript = strCreateSelectScript & CreateMainSpecRunScript(objSelectNdElement, strSelectRef, True)
        End If
        ' Specify segments of this select whose specific-num has no '_', plus depend repeats not
        ' nested inside another depend area. Nested ones are reached through their parents'
        ' generated functions.
        nodeSpecificElementSet = objSelectNdElement.selectNodes( _
         ".//*[@select-num='" & strSelectNum & "' and " & _
         "(   (@select-node='specify' and not(contains(@specific-num,'_')))" & _
         " or (@repeat='depend' and not(ancestor::area[@repeat='depend']))" & _
         ")]")
        For Each nodeSpecificElement In nodeSpecificElementSet
            strCreateSelectScript = strCreateSelectScript & CreateMainSpecRunScript(nodeSpecificElement, strSelectRef, False)
        Next

        ' Only a real select spawns pseudo selects, so the recursion below is one level deep.
        If Not blnPseudoSelect Then
' Pseudoselect pro kazdy segment se source-key
            nodeFdkCountSet = mobjDocument.DocDefNode.selectNodes( _
             "./content//*[@select-num='" & strSelectNum & "' and @source-key and not(@source-key='')]")
            For Each nodeFdkCount In nodeFdkCountSet
                ' The counter starts at zero, so pseudo selects are numbered 1..n. The call line
                ' and the recursive definition use the same number, which keeps their names
                ' matched.
                intPsCount += 1
                ' Relative path from the select node to the element carrying source-key; it is
                ' passed to selectSingleNode in the generated call.
                strPseudoSelNodeName = rXdU.GetRelRefBetween(objSelectNdElement, nodeFdkCount, "", "")
                strCreateSelectScript = strCreateSelectScript & "   PseudoSelect_" & strSelectNum & "_" _
                 & CType(intPsCount, String) & "(oSelNode.selectSingleNode('" & strPseudoSelNodeName & "'), oSrcRootNd)" & vbCrLf
                ' Builds the PseudoSelect_N_k definition. It is collected separately and emitted
                ' after this function's closing brace.
                strPseudoScript = strPseudoScript & CreateSelectScript(nodeFdkCount, True, objSelectNdElement, intPsCount)
            Next
        End If
        ' Pseudo functions end with readPseudoSel, after beforePsSelect opened them at the top.
        If blnPseudoSelect Then strCreateSelectScript = strCreateSelectScript & "   readPseudoSel(oSelNode)" & vbCrLf
        ' Closing brace first, then any pseudo-select definitions, each followed by a blank line.
        Return strCreateSelectScript & "}" & vbCrLf & vbCrLf & strPseudoScript
    End Function

'Vytvóøí jeden øádek selectscriptu
    Private Function CreateSelReadElemScrRow(ByRef objSelectNdElement As MSXML2.IXMLDOMElement, _
     ByRef objSelBelongElem As MSXML2.IXMLDOMElement, ByRef strSelNodeRef As String) As String
        ' Emits one call line: initElem or frgnElem(target node, oSrcRootNd, '.'+source reference,
        ' influence flag, 'initial'). The target is oSelNode itself, or for an area select a node
        ' found by a relative path.
        Dim objForeignElement As MSXML2.IXMLDOMElement
        Dim strElemReference As String, strForSegmentRef As String
        Dim strInitOrForeign As String, strCreateSelReadElemScrRow As String
        strCreateSelReadElemScrRow = ""

' Zjištìní data-path pro element
        If rpU.GetAttribute(objSelBelongElem, "redirect-ref") <> "" Then
            strElemReference = CType(objSelBelongElem.getAttribute("redirect-ref"), String)
            ' InStr from position 2 finds the second slash, so the first path step is dropped.
            ' Example: "/x/y/z" becomes "/y/z", and later "./y/z".
            strElemReference = Mid(strElemReference, InStr(2, strElemReference, "/", CompareMethod.Text))
        Else
            ' Without redirect-ref, the part of xsource-way after "/content/" gets a leading slash
            ' and is converted to a reference.
            strElemReference = rXdU.ConvertXDSPathToReference("/" _
                 & rpU.SubstrAfter(CType(objSelBelongElem.getAttribute("xsource-way"), String), "/content/"))
        End If
        objForeignElement = objSelBelongElem.selectSingleNode(CType(objSelBelongElem.getAttribute("xsource-way"), String))

' Získání segment reference na segment, pod kterým je Select počítán
        strForSegmentRef = rXdU.GetSegmentReferenceInDocument(objSelBelongElem)

        ' The source attribute decides the service call: values starting with "ini", in any case,
        ' use initElem; everything else uses frgnElem.
        If Left(CType(objSelBelongElem.getAttribute("source"), String), 3) = "ini" Then
            strInitOrForeign = "svcObj.initElem"
        Else
            strInitOrForeign = "svcObj.frgnElem"
        End If
        ' Pokud je select-node area, odkazuje se relativne na segment
        If objSelectNdElement.nodeName = "area" Then
            strCreateSelReadElemScrRow = "   " & strInitOrForeign & "(oSelNode.selectSingleNode('./"
            ' Len+2 also skips the slash after the prefix. Example: select "/a/b" and segment
            ' "/a/b/c/d" give Mid from 6 = "c/d", so "./c/d".
            strCreateSelReadElemScrRow = strCreateSelReadElemScrRow & Mid(strForSegmentRef, Len(strSelNodeRef) + 2)
            strCreateSelReadElemScrRow = strCreateSelReadElemScrRow & "'), oSrcRootNd, '"
        Else
            strCreateSelReadElemScrRow = strCreateSelReadElemScrRow & "   " & strInitOrForeign _
                & "(oSelNode, oSrcRootNd, '"
        End If

        Return strCreateSelReadElemScrRow & "." _
             & strElemReference & "'" & GetInfluanceArgument(objSelBelongElem) & _
             ", '" & rpU.GetAttribute(objSelBelongElem, "initial") _
             & "')" & vbCrLf
    End Function

    ''' <summary>
    ''' Returns ",true" as soon as one count-infl target exists in the definition's content,
    ''' otherwise ",false". A DBNull from getAttribute counts as no count-infl. Each ';' entry
    ''' contributes only its text before ':' as a reference. Example: "p/q:1;r:2" checks p/q and
    ''' then r.
    ''' </summary>
    Private Function GetInfluanceArgument(ByRef objSegmElm As MSXML2.IXMLDOMElement) As String
        Dim strReturn As String, arrInflArgs() As String, strArguments() As String, Arg As Short
        Dim objInfluedElm As MSXML2.IXMLDOMElement
        If IsDBNull(objSegmElm.getAttribute("count-infl")) Then
            Return ",false"
        Else
            strReturn = "false"
            arrInflArgs = Split(objSegmElm.getAttribute("count-infl"), ";", , CompareMethod.Text)
            For Arg = 0 To UBound(arrInflArgs)
                strArguments = Split(arrInflArgs(Arg), ":", , CompareMethod.Text)
                ' The reference is converted to an XDS path and looked up under content, relative
                ' to the definition node.
                objInfluedElm = mobjDocument.DocDefNode.selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(strArguments(0), False, False))
                If Not objInfluedElm Is Nothing Then
                    strReturn = "true"
                    Exit For
                End If
            Next
            Return "," & strReturn
        End If
    End Function

    ''' <summary>
    ''' Two-flag variant giving ",x,y". x is true when an edit-infl target exists and differs from
    ''' this element in select-num or specific-num. y is true whenever count-infl is present.
    ''' </summary>
    Private Function GetInfluanceArgumentsPUVODNIsDvemaArgumenty(ByRef objSegmElm As MSXML2.IXMLDOMElement) As String
        Dim strReturn_1 As String, arrInflArgs() As String
        Dim arrArguments() As String, Arg As Short
        Dim objInfluedElm As MSXML2.IXMLDOMElement
        If IsDBNull(objSegmElm.getAttribute("appear-infl")) And _
            IsDBNull(objSegmElm.getAttribute("edit-infl")) And _
            IsDBNull(objSegmElm.getAttribute("count-infl")) Then
            ' All three attributes absent means both flags are false without any lookup.
            Return ",false,false"
        Else
            strReturn_1 = "false"
            arrInflArgs = Split(rpU.GetAttribute(objSegmElm, "edit-infl") & rpU.GetAttribute(objSegmElm, "edit-infl") & ";", ";", , CompareMethod.Text)
            For Arg = 0 To UBound(arrInflArgs)
                arrArguments = Split(arrInflArgs(Arg), ":", , CompareMethod.Text)
                objInfluedElm = mobjDocument.DocDefNode.selectSingleNode("content" & rXdU.ConvertReferenceToXDSPath(arrArguments(0), False, False))
                If Not objInfluedElm Is Nothing Then
                    ' A target with the same select-num and specific-num is filled in the same
                    ' pass, so it does not set the flag.
                    If rpU.GetAttribute(objInfluedElm, "select-num") <> rpU.GetAttribute(objSegmElm, "select-num") Or _
                        rpU.GetAttribute(objInfluedElm, "specific-num") <> rpU.GetAttribute(objSegmElm, "specific-num") Then
                        strReturn_1 = "true"
                        Exit For
                    End If
                End If
            Next

            ' The second flag depends only on whether count-infl is present, not on its content.
            If IsDBNull(objSegmElm.getAttribute("count-infl")) Then
                Return "," & strReturn_1 & ",false"
            Else
                Return "," & strReturn_1 & ",true"
            End If
        End If
    End Function

    Private Function CreateMainSpecRunScript(ByRef objMainSpecNdElem As MSXML2.IXMLDOMElement, _
     ByRef strSelNodeRef As String, ByRef blnIsItBothTypeNode As Boolean) As String
        Dim objForeignElement As MSXML2.IXMLDOMElement, strCreateMainSpecRunScript As String
        Dim strSpecRef As String, strElemReference As String
        ' Source repeat segment, used for the source reference when there is no redirect-ref.
        objForeignElement = rXdU.GetSourceRepeatSegm(objMainSpecNdElem, False)

        strElemReference = rpU.GetAttribute(objMainSpecNdElem, "redirect-ref")
        If strElemReference <> "" Then
            ' Same second-slash trim as in CreateSelReadElemScrRow: "/x/y/z" gives "/y/z".
            strElemReference = Mid(strElemReference, InStr(2, strElemReference, "/", CompareMethod.Text))
        Else
            ' Emits a call whose name and arguments match a definition produced by
            ' CreateSpecificScripts: Specify_depends_<id> for depend repeats, otherwise
            ' Specify_<specific-num>. The arguments are oSelNode, the specify path, oSrcRootNd and
            ' the source path. Example: specific-num 2, both-type, redirect "/x/y/z" gives
            ' Specify_2(oSelNode, '.', oSrcRootNd, './y/z').
            strElemReference = rXdU.GetSegmentReferenceInDocument(objForeignElement)
        End If

        If rpU.GetAttribute(objMainSpecNdElem, "repeat") = "depend" Then
            strCreateMainSpecRunScript = "   Specify_depends_" + objMainSpecNdElem.getAttribute("id") + "("
        Else
            strCreateMainSpecRunScript = "   Specify_" + _
            objMainSpecNdElem.getAttribute("specific-num") + "("
        End If
        If blnIsItBothTypeNode Then
            ' A both-type node is the select node itself, so its specify path is '.'.
            strCreateMainSpecRunScript = strCreateMainSpecRunScript + "oSelNode, '.'"
        Else
            strSpecRef = rXdU.GetSegmentReferenceInDocument(objMainSpecNdElem)
            ' Other specify nodes are addressed relative to the select node, with the same Len+2
            ' trim as above.
            strCreateMainSpecRunScript = strCreateMainSpecRunScript _
                 & "oSelNode, './" & Mid(strSpecRef, Len(strSelNodeRef) + 2) & "'"
        End If
        strCreateMainSpecRunScript = strCreateMainSpecRunScript _
         & ", oSrcRootNd, '." & strElemReference & "')" & vbCrLf
        Return strCreateMainSpecRunScript
    End Function
    ' Pro každý Specify vytvoøí specifikaèní skripty pro uložení dat.
    Private Function CreateSpecificScripts() As String
        ' Emits one function per content node with select-node specify or both, or repeat depend.
        ' The parameters are (oSelNode, sSpRef, oSrcRefNode, sRef), plus idx for depend. The body
        ' fills the node's elements, marks fsk and change-key, clears earlier repeats and calls
        ' the secondary specifies nested beneath it. Empty when no such node exists.
        Dim nodeSpecifAllSet As MSXML2.IXMLDOMNodeList, nodeSpecifRepeat As MSXML2.IXMLDOMElement
        Dim nodeFdkSpEntSet As MSXML2.IXMLDOMNodeList, nodeFdkSpEnt As MSXML2.IXMLDOMElement
        Dim nodeSpecifRepeatSet As MSXML2.IXMLDOMNodeList, nodeRepeatElement As MSXML2.IXMLDOMElement
        Dim strSourceSpecSegm As String, strTargetSpecSegm As String, nodeTargetElement As MSXML2.IXMLDOMElement
        Dim strSourceSpecSegmArray As String(), strTargetSpecSegmArray As String(), nodeTargetElemDsAction As String, strSourceFunction As String
        Dim strSourceSpecSegmPart As String, strTargetSpecSegmPart As String
        Dim strFdkSourceSegm As String, strFdkTargetSegm As String
        Dim blnDpTy As Boolean, strTargetSpecifNum As String, strSelSegmNum As String
        Dim srnSourceSpSegNameDep As String, strSpecRef As String
        Dim intArrayIndex As Short
        Dim selectElementSet As MSXML2.IXMLDOMNodeList
        Dim nodeSelectElement As MSXML2.IXMLDOMElement

        CreateSpecificScripts = ""
        nodeSpecifAllSet = (mobjDocument.DocDefNode.selectNodes _
         ("./content//*[@select-node='specify' or @select-node='both' or  @repeat='depend']"))
        If nodeSpecifAllSet.length = 0 Then
' Žádný Specify
        Else
            CreateSpecificScripts = vbCrLf
        End If
        For Each nodeSpecifRepeat In nodeSpecifAllSet
' Aktualizace funkcí pro depend
            If rpU.GetAttribute(nodeSpecifRepeat, "repeat") = "depend" Then
                strSelSegmNum = rpU.GetAttribute(nodeSpecifRepeat, "select-num")
                srnSourceSpSegNameDep = CType(nodeSpecifRepeat.getAttribute("id"), String)
                ' The "x" values are placeholders for the parts that do not apply to this kind of
                ' node.
                strTargetSpecifNum = "x"
                blnDpTy = True
            Else
                strTargetSpecifNum = CType(nodeSpecifRepeat.getAttribute("specific-num"), String)
                blnDpTy = False
                strSelSegmNum = "x"
                srnSourceSpSegNameDep = "x"
            End If
            ' Získání target specificke reference
            nodeTargetElement = rXdU.GetSourceRepeatSegm(nodeSpecifRepeat, False)
            ' Source and target segment references are the prefixes against which every path below
            ' is made relative.
            strSourceSpecSegm = rXdU.GetSegmentReferenceInDocument(nodeTargetElement)
            strTargetSpecSegm = rXdU.GetSegmentReferenceInDocument(nodeSpecifRepeat)
            ' Example: specific-num 4 gives function Specify_4(oSelNode, sSpRef, oSrcRefNode,
            ' sRef){. Depend id d1 gives Specify_depends_d1(oSelNode, sSpRef, oSrcRefNode, sRef,
            ' idx){.
            CreateSpecificScripts = CreateSpecificScripts & "function Specify_" _
                & IIf(blnDpTy, "depends_" + srnSourceSpSegNameDep, strTargetSpecifNum) _
                & "(oSelNode, sSpRef, oSrcRefNode, sRef" _
                & IIf(blnDpTy, ", idx", "") & "){" & vbCrLf

            If blnDpTy Then
                ' A call without a numeric idx asks prepDpnd for a count and then calls the same
                ' function once per index from 0. That outer call returns without filling anything
                ' itself.
                CreateSpecificScripts = CreateSpecificScripts & _
                   "   if (typeof(idx) != 'number'){" & vbCrLf & _
                   "      dpndCnt = svcObj.prepDpnd(oSelNode, sSpRef, oSrcRefNode, sRef)" & vbCrLf & _
                   "      for (var i = 0; i < dpndCnt; i++)" & vbCrLf & _
                   "         Specify_depends_" & srnSourceSpSegNameDep & "(oSelNode, sSpRef, oSrcRefNode, sRef, i)" & vbCrLf & _
                   "      return }" & vbCrLf
                ' Each indexed call works on the idx-th node matching sSpRef, and extends the
                ' source reference with the same index.
                CreateSpecificScripts = CreateSpecificScripts & _
                   "   var oSpecNode = oSelNode.selectSingleNode(sSpRef + '[' + idx + ']')" & vbCrLf & _
                   "   var sRef2 = sRef + '[' + idx + ']/'" & vbCrLf
                ' Outside a depend area of the same select, elements owned by other depend
                ' segments are excluded. Inside one, all elements of the select are taken.
                If nodeSpecifRepeat.selectNodes("ancestor::area[@repeat='depend' and @select-num='" & strSelSegmNum & "']").length = 0 Then
                    selectElementSet = nodeSpecifRepeat.selectNodes("descendant-or-self::element[@select-num='" & strSelSegmNum & "' and not(ancestor-or-self::*[@repeat='depend' and @id!='" & srnSourceSpSegNameDep & "'])]")
                Else
                    selectElementSet = nodeSpecifRepeat.selectNodes("descendant-or-self::element[@select-num='" & strSelSegmNum & "']")
                End If
            Else
                ' sSpRef may arrive as a node or a path string, and a string is resolved against
                ' oSelNode. A missing node ends the generated function.
                CreateSpecificScripts = CreateSpecificScripts & "   var oSpecNode = sSpRef; if (typeof(oSpecNode) == 'string') oSpecNode = oSelNode.selectSingleNode(sSpRef)"
                CreateSpecificScripts = CreateSpecificScripts & vbCrLf & "   if (oSpecNode == null) return" & vbCrLf

                ' The source node for this specify comes from the s_<specific-num> entry's
                ' specifyFor.
                CreateSpecificScripts = CreateSpecificScripts & "   var oSrcNode = snds.c.s_" & strTargetSpecifNum & ".specifyFor(oSpecNode, oSrcRefNode, sRef)" & vbCrLf
                ' Searches from the parent, so elements with this specific-num anywhere under the
                ' parent are included.
                selectElementSet = nodeSpecifRepeat.selectNodes("..//element[@specific-num='" & strTargetSpecifNum & "']")
            End If
            For Each nodeSelectElement In selectElementSet
                nodeTargetElement = nodeSelectElement.selectSingleNode(CType(nodeSelectElement.getAttribute("xsource-way"), String))
                strSourceSpecSegmPart = rXdU.GetSegmentReferenceInDocument(nodeTargetElement)
                strTargetSpecSegmPart = rXdU.GetSegmentReferenceInDocument(nodeSelectElement)
                If Left(CType(nodeSelectElement.getAttribute("source"), String), 3) = "ini" Then
                    nodeTargetElemDsAction = "svcObj.initElem"
                Else
                    nodeTargetElemDsAction = "svcObj.frgnElem"
                End If
                ' For an area, each element is addressed relative to the spec node. Depend rows
                ' prefix the indexed sRef2 to the source path.
                If nodeSpecifRepeat.nodeName = "area" Then
                    CreateSpecificScripts = CreateSpecificScripts & "   " & nodeTargetElemDsAction & "(oSpecNode.selectSingleNode('./"
                    CreateSpecificScripts = CreateSpecificScripts & Mid(strTargetSpecSegmPart, Len(strTargetSpecSegm) + 2)
                    CreateSpecificScripts = CreateSpecificScripts & "'), oSrcNode, " & IIf(blnDpTy, "sRef2 + ", "") & "'"
                Else
                    CreateSpecificScripts = CreateSpecificScripts & "   " & nodeTargetElemDsAction & "(oSpecNode, oSrcNode, " & IIf(blnDpTy, "sRef2 + ", "") & "'"
                End If
                ' Source path relative to the source segment: "." when equal, "./rest" when below
                ' it. Otherwise one "../" is added per trailing step removed until a prefix
                ' matches, and the remainder is appended. Example: segment "/a/b/c", part
                ' "/a/d/e": strip c, add ../; strip b to "/a", add ../, match; Mid from 4 gives
                ' "d/e", so "../../d/e".
                If Left(strSourceSpecSegmPart, Len(strSourceSpecSegm)) = strSourceSpecSegm Then
                    If strSourceSpecSegm = strSourceSpecSegmPart Then
                        CreateSpecificScripts = CreateSpecificScripts & "."
                    Else
                        CreateSpecificScripts = CreateSpecificScripts & "./" & Mid(strSourceSpecSegmPart, Len(strSourceSpecSegm) + 2)
                    End If
                Else
                    strSourceSpecSegmArray = Split(strSourceSpecSegm, "/", , CompareMethod.Text)
                    strTargetSpecSegmArray = Split(strSourceSpecSegmPart, "/", , CompareMethod.Text)
                    strSourceFunction = strSourceSpecSegm
                    For intArrayIndex = UBound(strSourceSpecSegmArray) To 0 Step -1
                        strSourceFunction = Left(strSourceFunction, Len(strSourceFunction) - Len(strSourceSpecSegmArray(intArrayIndex)) - 1)
                        CreateSpecificScripts = CreateSpecificScripts & "../"
                        If Left(strSourceSpecSegmPart, Len(strSourceFunction)) = strSourceFunction Then
                            Exit For
                        End If
                    Next
                    CreateSpecificScripts = CreateSpecificScripts & Mid(strSourceSpecSegmPart, Len(strSourceFunction) + 2)
                End If
                ' Closes the row with the influence flag and the element's initial value.
                CreateSpecificScripts = CreateSpecificScripts & "'" & GetInfluanceArgument(nodeSelectElement) & _
                   ", '" & rpU.GetAttribute(nodeSelectElement, "initial") _
                   & "')" & vbCrLf
            Next
            ' fsk takes the source node's skey, and change-key marks the spec node as changed.
            CreateSpecificScripts = CreateSpecificScripts _
               & "   oSpecNode.setAttribute('fsk', GetAttr(oSrcNode,'skey'))" & vbCrLf
            CreateSpecificScripts = CreateSpecificScripts _
               & "   oSpecNode.setAttribute('change-key','true')" & vbCrLf

            ' Mazani drivejsich opakovani plneni
            nodeSpecifRepeatSet = nodeSpecifRepeat.selectNodes( _
             "./*[starts-with(@specific-num, '" & strTargetSpecifNum & "') and @repeat!='none']")
            For Each nodeRepeatElement In nodeSpecifRepeatSet
                strSpecRef = rXdU.GetSegmentReferenceInDocument(nodeRepeatElement)
                ' "." plus the part after the target reference. Example: "/a/b" and "/a/b/c" give
                ' "./c".
                strSpecRef = "." & Mid(strSpecRef, Len(strTargetSpecSegm) + 1)
                CreateSpecificScripts = CreateSpecificScripts & "   svcObj.rmvNxtReps(oSpecNode.selectNodes('" _
                   & strSpecRef & "'))" & vbCrLf
            Next
            ' Doplnìno plnìní sekundárnich _XX
            nodeFdkSpEntSet = nodeSpecifRepeat.selectNodes( _
             "./*[starts-with(@specific-num,'" & strTargetSpecifNum & "_') and @select-node='specify']")
            For Each nodeFdkSpEnt In nodeFdkSpEntSet
                nodeTargetElement = rXdU.GetSourceRepeatSegm(nodeFdkSpEnt, False)
                strFdkSourceSegm = rXdU.GetSegmentReferenceInDocument(nodeTargetElement)
                strFdkTargetSegm = rXdU.GetSegmentReferenceInDocument(nodeFdkSpEnt)
                If rpU.GetAttribute(nodeFdkSpEnt, "repeat") = "depend" Then
                    ' Depend secondaries call the id-named function without idx, so its own
                    ' prepDpnd loop runs.
                    CreateSpecificScripts = CreateSpecificScripts & "   Specify_depends_" _
                    + nodeFdkSpEnt.getAttribute("id") + "(oSpecNode, './"

                Else
                    CreateSpecificScripts = CreateSpecificScripts & "   Specify_" _
                      + nodeFdkSpEnt.getAttribute("specific-num") + "(oSpecNode, './"
                End If
                ' Same Len+2 trim as elsewhere, giving the target path under './'.
                CreateSpecificScripts = CreateSpecificScripts _
                  & Mid(strFdkTargetSegm, Len(strTargetSpecSegm) + 2)
                CreateSpecificScripts = CreateSpecificScripts _
                  & "', oSrcNode, '"

                If Left(strFdkSourceSegm, Len(strSourceSpecSegm)) = strSourceSpecSegm Then
                    ' Len+1 keeps the separating slash, so "/a/b" and "/a/b/c" give "./c", and
                    ' equal paths give ".".
                    CreateSpecificScripts = CreateSpecificScripts _
                       & "." & Mid(strFdkSourceSegm, Len(strSourceSpecSegm) + 1) & "')" & vbCrLf
                Else
                    ' Same upward walk as for element rows, adding "../" per stripped step until
                    ' the source reference is a prefix.
                    strSourceSpecSegmArray = Split(strSourceSpecSegm, "/", , CompareMethod.Text)
                    strTargetSpecSegmArray = Split(strFdkSourceSegm, "/", , CompareMethod.Text)
                    strSourceFunction = strSourceSpecSegm
                    For intArrayIndex = UBound(strSourceSpecSegmArray) To 0 Step -1
                        strSourceFunction = Left(strSourceFunction, Len(strSourceFunction) - Len(strSourceSpecSegmArray(intArrayIndex)) - 1)
                        CreateSpecificScripts = CreateSpecificScripts & "../"
                        If Left(strFdkSourceSegm, Len(strSourceFunction)) = strSourceFunction Then
                            Exit For
                        End If
                    Next
                    CreateSpecificScripts = CreateSpecificScripts _
                     & Mid(strFdkSourceSegm, Len(strSourceFunction) + 2) _
                     & "')" & vbCrLf
                End If
            Next
            ' Each generated function ends with a brace and a blank line.
            CreateSpecificScripts = CreateSpecificScripts & "}" _
             & vbCrLf & vbCrLf
        Next
    End Function

    ''' <summary>
    ''' Returns the class's own error object, holding the first failure recorded during CreateForm.
    ''' </summary>
    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property
End Class
