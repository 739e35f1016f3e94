Option Compare Text

Public Class frmSubstepsTester

    ''' <summary>
    ''' Holds the where, sort and page parts of a REST API filter as the server returns them after
    ''' parsing the query string. TransformDoc reads only the Sql fields, and it writes a field into
    ''' the template only when that field is not empty. bContent becomes True only after a
    ''' successful parse.
    ''' </summary>
    Private Structure restApi
        Dim bContent As Boolean
        Dim sWhereSql As String
        Dim sWhereUrl As String
        Dim sSortSql As String
        Dim sSortUrl As String
        Dim sPageSql As String
        Dim sPageUrl As String
    End Structure
    ''' <summary>
    ''' Settings document loaded from SettsFileRef, with a root holding init elements. Its first
    ''' child is the active configuration: GetInitProperty and SetInitProperty always work on it, so
    ''' choosing a configuration means moving its init element to the front.
    ''' </summary>
    Private mobjWorkDom As New MSXML2.DOMDocument60
    ''' <summary>
    ''' Stays False while RefreschProps fills the controls. The change handlers test it and exit
    ''' early, so values set from code are not written back and RefreschProps is not entered again
    ''' recursively.
    ''' </summary>
    Private mblnDrivs As Boolean = False
    ''' <summary>
    ''' Shared helper for attributes, folders, the work folder, the mode flags and the server client
    ''' used throughout the form.
    ''' </summary>
    Private rpU As New CReplicUtilities
    ''' <summary>
    ''' File name that SettsFileRef joins to the work folder.
    ''' </summary>
    Private Const SETTS_FILE As String = "ast-inits.mxl"

#Disable Warning IDE1006 ' Naming Styles
    ''' <summary>
    ''' Runs the whole test chain. It saves the form settings, loads the action's settings.mxl and
    ''' the request file, and applies extract-soap.xsl. Then, for each action-step, it transforms
    ''' each substep's assembled input and optionally sends it to the server. Every stage writes
    ''' numbered files (NN-NN_A-input.xml, _B-temp.xsl, _C-result.xml) into the output folder, and
    ''' later substeps read earlier results back from there.
    ''' </summary>
    Private Sub btnRun_Click(sender As Object, e As EventArgs) Handles btnRun.Click
        Dim docSavedInput As New MSXML2.DOMDocument60
        Dim colActionSubPsteps As MSXML2.IXMLDOMNodeList
        Dim docFromServer As New MSXML2.DOMDocument60
        Dim colActionStepList As MSXML2.IXMLDOMNodeList
        Dim objStepNode As MSXML2.IXMLDOMElement
        Dim colInputSteps As MSXML2.IXMLDOMNodeList
        Dim objSubstepNode As MSXML2.IXMLDOMElement
        Dim colSubstepNodes As MSXML2.IXMLDOMNodeList
        Dim objInputStepNode As MSXML2.IXMLDOMElement
        Dim objSavednode As MSXML2.IXMLDOMElement
        Dim docSavedSubstepInput As MSXML2.DOMDocument60
        Dim docSavedSubstepSource As New MSXML2.DOMDocument60
        Dim docSavedStepInput As MSXML2.DOMDocument60
        Dim docNewTemRes As MSXML2.DOMDocument60
        Dim nodeSaveDoc As MSXML2.IXMLDOMElement
        Dim strActionPart As String
        Dim strParams(,) As String
        Dim procApi As restApi
        Dim aVals() As String
        Dim strSourceFld As String = ""
        Dim strBuildName As String
        Dim strSaveFld As String
        Dim sAaReq As String
        Dim aSsNumbers() As String = Nothing
        Dim strLastSoapReq As String
        Dim strTemDestin As String
        Dim lngPrefixNum As Short
        Dim lngSubstNum As Short
        Dim nLacc As Long


        ' Here you read all user settings and write them back as redefined XML tree
        SaveInitSets(True)
        ' In shared mode a default server address must exist. In single mode the client takes its
        ' address from the form's server box and its authentication from the application settings.
        If Not rpU.AstSingleMode And rpU.AstDefServerAddress = "" Then MsgBox("Není nastavena HTTP adresa alvaro serveru.") : Exit Sub
        If rpU.AstSingleMode Then
            rpU.AstQuavarelClient.FxnServerAddress = txtServerAdr.Text
            rpU.AstQuavarelClient.FxnCombinatedAuth = RpTransfer.rpSettings.AppSettings.BasicServerFoldersSrvCombAuth
        End If

        ' The template base address is built from the server, the fixed path and the action
        ' folder. With action folder "orders" and build "b1", settings.mxl is read from
        ' <server>/shared/actions/_transforms/orders/b1/settings.mxl. An empty build adds no
        ' segment.
        strSourceFld = rpU.AstQuavarelClient.FxnServerAddress & "/shared/actions/_transforms/" & txtActionFolder.Text & "/"
        strBuildName = CStr(IIf(txtBuildFld.Text = "", "", txtBuildFld.Text & "/"))
        strSaveFld = txtOutputFolder.Text
        ' Creation of a file system for target files if not exists
        If Not rpU.MakeFolderWay(strSaveFld, True, False) Then MsgBox(rpLang("frmSubstepsTester", 1, 1, 1, False, "", False) & vbCrLf & "   " & strSaveFld) : Exit Sub

        ' Logs in only when not already online; a failed login ends the run without a message.
        If Not rpU.AstQuavarelClient.OnLine Then If Not rpU.AstQuavarelClient.LoginToServer(True) Then Exit Sub

        ' this is request for getting api information from server definitions - the api is for nead of link transformations
        procApi.bContent = False

        Try
            With docSavedInput : .async = False : End With
            With docFromServer : .async = False : End With

            ' The filter is processed only when the REST checkbox is on and the trimmed filter
            ' text is not blank.
            If chbRestApiCall.Checked And Trim$(txtRestApiFilter.Text) <> "" Then
                ' or i have some REST API filter definition - this is proceeded here
                Dim asFind As String = Trim$(txtRestApiFilter.Text)
                ' Safe to take the first character, because the trimmed text is known to be
                ' non-blank here.
                Dim aroot As String = asFind.Substring(0, 1)

                ' maybe the slash is on the beginning, we need to remove it..
                If aroot = "/" Then asFind = asFind.Substring(1)

                ' Appending "?" guarantees at least two elements, so acFind(1) exists even without
                ' a query. "ph/pa/step?x=1" gives "ph/pa/step" and "x=1"; "ph/pa/step" gives
                ' "ph/pa/step" and "". Any text after a second "?" is ignored.
                Dim acFind() As String = Split(asFind & "?", "?")

                ' it is extracted request path, now we need extract phases names to a separate array
                ' path has form of: "phase/part/action-step" or /phase/part/action-step - request for all substeps from the action step
                ' for one substep the path has form of: "phase/part/action-step/step" or /phase/part/action-step/step
                If acFind(0) <> "" Then aSsNumbers = Split(acFind(0), "/")

                ' it is request url qry - phase is a key for one substep only, only singles params are supported on form param=value
                If acFind(1) <> "" Then

                    ' Nothing beter i have find for transforming of arbitrary data they were in querystring, the data might be not well-formed..
                    ' it iw why i use the extract-rest-api-request.xsl used here as like IDX-transformation for internal data format for extracting..
                    docFromServer.loadXML("<?xml version='1.0' encoding='utf-8'?><request><parse-api-request api='2.0'/></request>")
                    ' The raw query string goes in as an attribute value, not as inline XML, so
                    ' data that is not well-formed cannot break the request document. Hyphens in
                    ' the action name are turned into underscores.
                    rpU.SetAttribute(docFromServer.documentElement.firstChild, "url-params", acFind(1), "")
                    rpU.SetAttribute(docFromServer.documentElement.firstChild, "action", txtActionFolder.Text.Replace("-", "_"), "")

                    ' Extrakction of where, pages and sorting paramas from the definition 
                    objSavednode = rpU.AstQuavarelClient.GetXMLFromServer(docFromServer.documentElement, "", False, False, False, Nothing, False, "")
                    ' A missing response or a response of type error raises. The Catch below shows
                    ' the message and ends the run.
                    If objSavednode Is Nothing Then Err.Raise(1, , rpLang("frmSubstepsTester", 1, 2, 1, False, "", False))
                    objSavednode = objSavednode.selectSingleNode("/response/parse-api-request")
                    If objSavednode.getAttribute("type") = "error" Then Err.Raise(1, , rpLang("frmSubstepsTester", 1, 2, 1, False, "", False) & objSavednode.getAttribute("detail") & vbCrLf & rpU.GetAttribute(objSavednode.selectSingleNode("error"), "detail"))
                    procApi.bContent = True

                    ' GetAttribute on a missing where, page or sort element presumably yields "",
                    ' so that part is simply not injected.
                    procApi.sWhereSql = rpU.GetAttribute(objSavednode.selectSingleNode("where"), "sql")
                    procApi.sWhereUrl = rpU.GetAttribute(objSavednode.selectSingleNode("where"), "url")

                    ' The server's "no-where", "no-page" and "no-sort" markers mean the part is
                    ' absent. They are turned into "" so TransformDoc leaves the matching template
                    ' param alone.
                    If procApi.sWhereSql = "no-where" Then procApi.sWhereSql = ""

                    procApi.sPageSql = rpU.GetAttribute(objSavednode.selectSingleNode("page"), "sql")
                    procApi.sPageUrl = rpU.GetAttribute(objSavednode.selectSingleNode("page"), "url")
                    If procApi.sPageSql = "no-page" Then procApi.sPageSql = ""

                    procApi.sSortSql = rpU.GetAttribute(objSavednode.selectSingleNode("sort"), "sql")
                    procApi.sSortUrl = rpU.GetAttribute(objSavednode.selectSingleNode("sort"), "url")
                    If procApi.sSortSql = "no-sort" Then procApi.sSortSql = ""

                Else

                    ' In this branch the marker strings are kept as they are. Because TransformDoc
                    ' only checks for non-empty text, it writes "no-where", "no-page" and
                    ' "no-sort" as the text of the _where, _page and _sort params.
                    procApi.bContent = False
                    procApi.sWhereSql = "no-where" : procApi.sWhereUrl = ""
                    procApi.sPageSql = "no-page" : procApi.sPageUrl = ""
                    procApi.sSortSql = "no-sort" : procApi.sSortUrl = ""

                End If
            End If

            ' Exit Sub inside the Try is allowed; the run ends after the message and before any
            ' transform.
            If Not docSavedInput.load(strSourceFld & strBuildName & "settings.mxl") Then MsgBox(rpLang("frmSubstepsTester", 1, 3, 1, False, "", False) & strSourceFld & strBuildName & "settings.mxl") : Exit Sub
            ' A request file that fails to load raises with the parser's reason, and the Catch
            ' turns it into a message.
            If Not docFromServer.load(txtRequestDestin.Text) Then Err.Raise(1, , txtRequestDestin.Text & vbCrLf & docFromServer.parseError.reason)
            ' The prefix 00 marks the initial extract stage. A substep whose from attribute is
            ' "00" later reads 00_C-result.xml.
            docFromServer.save(strSaveFld & "\00_A-input.xml")

        Catch ex As Exception
            MsgBox(rpLang("frmSubstepsTester", 1, 4, 1, False, "", False) & vbCrLf & ex.Message)
            Exit Sub
        End Try

        ' PreviewXml returns True only when the user chooses run, so closing the preview any other
        ' way cancels the run.
        If chbInputCheck.Checked Then If Not PreviewXml(strSaveFld & "\00_A-input.xml", rpLang("frmSubstepsTester", 1, 5, 1, False, "", False)) Then Exit Sub

        ' Without an explicit build folder, the version attribute on the settings root chooses the
        ' build subfolder. strBuildName then becomes the full base address that every template
        ' name is appended to.
        If strBuildName = "" And GetAttrib(docSavedInput.documentElement, "version") <> "" Then strBuildName = GetAttrib(docSavedInput.documentElement, "version") & "/"
        strBuildName = strSourceFld & strBuildName
        ' The first transform runs with no parameter overrides; strParams is filled only from its
        ' result.
        strParams = Nothing

        ' now initial temp processing
        ' part of process would be then looping of action step substeps with all its variations & user actions
        Try
            ' processing of extract-soap.xsl template
            strTemDestin = strBuildName & "extract-soap.xsl"
            ' extract-soap.xsl is applied to the request. The template, with any REST values
            ' injected, is kept as 00_B-temp.xsl.
            docSavedStepInput = TransformDoc(docFromServer, strTemDestin, strSaveFld & "\00_B-temp.xsl", strParams, procApi)

            ' processing of sub-process params in substep definition and then assignment of params into temp again
            If rpU.GetAttribute(docSavedInput.documentElement, "params") <> "" And chbRestApiCall.Checked Then
                ' params holds a semicolon list of names. Each name i becomes attribute p-name
                ' with path segment i, or "" when the path is shorter. Example:
                ' params="phase;part;step" and path "a/b" give p-phase="a", p-part="b" and
                ' p-step="".
                aVals = Split(CStr(docSavedInput.documentElement.getAttribute("params")), ";")
                For nLacc = 0 To (aVals.Length - 1)

                    ' substeps has only on parameter, is is a filter value for the steps:
                    strLastSoapReq = ""
                    If Not aSsNumbers Is Nothing Then If aSsNumbers.Length > nLacc Then strLastSoapReq = aSsNumbers(CInt(nLacc))
                    docSavedStepInput.documentElement.setAttribute("p-" & aVals(CInt(nLacc)), strLastSoapReq)

                Next
            End If

            ' This is the file that substeps with from="00" load as input.
            docSavedStepInput.save(strSaveFld & "\00_C-result.xml")
            If chbOutputCheck.Checked Then If Not PreviewXml(strSaveFld & "\00_C-result.xml", rpLang("frmSubstepsTester", 1, 6, 1, False, "", False)) Then Exit Sub

            ' get results params, if exists
            colActionSubPsteps = docSavedStepInput.documentElement.selectNodes("@*[starts-with(name(), 'p-')]")

            If colActionSubPsteps.length > 0 Then

                ' Column 0 holds the name without "p-" and column 1 the value, so p-phase="a"
                ' becomes ("phase", "a"). These override the matching param or variable in every
                ' substep template.
                ReDim strParams(colActionSubPsteps.length - 1, 1)
                For nLacc = 0 To colActionSubPsteps.length - 1
                    strParams(CInt(nLacc), 0) = colActionSubPsteps(CInt(nLacc)).baseName.Substring(2)
                    strParams(CInt(nLacc), 1) = colActionSubPsteps(CInt(nLacc)).text
                Next

            End If


        Catch ex As Exception
            MsgBox(rpLang("frmSubstepsTester", 1, 7, 1, False, "", False))
            Exit Sub
        End Try

        ' Only action-step elements that contain substeps are processed. lngPrefixNum counts them
        ' from 1 and lngSubstNum restarts at 1 for each step, so the third substep of the second
        ' step is "2-3", stored as 02-03 by GetFSMark.
        colActionStepList = docSavedInput.selectNodes("/*/action-step[substep]")
        For Each objStepNode In colActionStepList
            lngSubstNum = 0
            lngPrefixNum += 1S
            strActionPart = rpU.GetAttribute(objStepNode, "phase") & "/" & rpU.GetAttribute(objStepNode, "part")
            colInputSteps = objStepNode.selectNodes("substep")
            For Each objSubstepNode In colInputSteps
                lngSubstNum += 1S
                sAaReq = lngPrefixNum & "-" & lngSubstNum

                Try

                    ' Each input element adds one child to a fresh <input/> root, in document
                    ' order. from="content" copies its first child. Any other value names an
                    ' earlier stage such as "1-2", whose 01-02_C-result.xml root is appended. A
                    ' missing file stops the run.
                    colSubstepNodes = objSubstepNode.selectNodes("input")

                    docSavedSubstepInput = New MSXML2.DOMDocument60
                    docSavedSubstepInput.async = False
                    docSavedSubstepInput.loadXML("<input/>")

                    For Each objInputStepNode In colSubstepNodes

                        Select Case rpU.GetAttribute(objInputStepNode, "from")
                            Case "content"
                                Call docSavedSubstepInput.documentElement.appendChild(objInputStepNode.firstChild.cloneNode(True))
                            Case Else
                                docSavedSubstepSource.async = False
                                If Not docSavedSubstepSource.load(strSaveFld & "\" & GetFSMark(CStr(objInputStepNode.getAttribute("from"))) & "_C-result.xml") Then
                                    MsgBox("Substep " & sAaReq & vbCrLf & rpLang("frmSubstepsTester", 1, 8, 1, False, "", False) & "'" & strSaveFld & "\" & GetFSMark(CStr(objInputStepNode.getAttribute("from"))) & "_C-result.xml'.")
                                    Exit Sub
                                End If

                                ' There is not any application of structure of the saved files!
                                Call docSavedSubstepInput.documentElement.appendChild(docSavedSubstepSource.documentElement.cloneNode(True))
                        End Select
                    Next

                    ' Here is save of the step input samples
                    docSavedSubstepInput.save(strSaveFld & "\" & GetFSMark(sAaReq) & "_A-input.xml")
                    ' When the preview is cancelled, the run stops before this substep's template
                    ' is applied.
                    If chbInputCheck.Checked Then If Not PreviewXml(strSaveFld & "\" & GetFSMark(sAaReq) & "_A-input.xml", rpLang("frmSubstepsTester", 1, 10, 1, False, "", False) & " " & lngPrefixNum & "." & lngSubstNum & "a" & rpLang("frmSubstepsTester", 1, 12, 1, False, "", False) & " " & strActionPart & "  -  " & rpLang("frmSubstepsTester", 1, 9, 1, False, "", False) & " (" & objSubstepNode.getAttribute("temp") & ")") Then Exit Sub

                    ' With the form call checkbox on, the template name comes from the temp-form
                    ' attribute instead of temp. A result with no root element ends the run, since
                    ' TransformDoc has already reported the problem.
                    docNewTemRes = TransformDoc(docSavedSubstepInput, strBuildName & objSubstepNode.getAttribute("temp" & IIf(chbFormCall.Checked, "-form", "")), strSaveFld & "\" & GetFSMark(sAaReq) & "_B-temp.xsl", strParams, procApi)
                    If docNewTemRes.documentElement Is Nothing Then Exit Sub

                    ' Saving of the step temp and output
                    docNewTemRes.save(strSaveFld & "\" & GetFSMark(sAaReq) & "_C-" & CStr(IIf(GetAttrib(objSubstepNode, "send") = "true", "pre-", "")) & "result.xml")
                    If chbOutputCheck.Checked Then If Not PreviewXml(strSaveFld & "\" & GetFSMark(sAaReq) & "_C-" & CStr(IIf(GetAttrib(objSubstepNode, "send") = "true", "pre-", "")) & "result.xml", rpLang("frmSubstepsTester", 1, 10, 1, False, "", False) & " " & lngPrefixNum & "." & lngSubstNum & "c" & rpLang("frmSubstepsTester", 1, 12, 1, False, "", False) & " " & strActionPart & "  -  " & rpLang("frmSubstepsTester", 1, 11, 1, False, "", False) & " (" & objSubstepNode.getAttribute("temp") & ")") Then Exit Sub

                    ' The following codes must be processed in send row case only..
                    If GetAttrib(objSubstepNode, "send") = "true" Then
                        ' Empty save-document elements stop the run unless the step's skip-empty
                        ' is "true". In that case they are removed from the document before
                        ' sending.
                        colSubstepNodes = docNewTemRes.selectNodes("/request/save-document[not(*)]")

                        If colSubstepNodes.length > 0 Then
                            If GetAttrib(objStepNode, "skip-empty") <> "true" Then
                                MsgBox(rpLang("frmSubstepsTester", 1, 15, 1, False, "", False))
                                Exit Sub
                            End If
                            For Each nodeSaveDoc In colSubstepNodes
                                nodeSaveDoc.parentNode.removeChild(nodeSaveDoc)
                            Next
                        End If

                        ' Empty document-set elements under save-draft follow the same skip-empty
                        ' rule.
                        colSubstepNodes = docNewTemRes.selectNodes("/request/save-draft/document-set[not(*)]")

                        If colSubstepNodes.length > 0 Then
                            If GetAttrib(objStepNode, "skip-empty") <> "true" Then
                                MsgBox(rpLang("frmSubstepsTester", 1, 16, 1, False, "", False))
                                Exit Sub
                            End If
                            For Each nodeSaveDoc In colSubstepNodes
                                nodeSaveDoc.parentNode.removeChild(nodeSaveDoc)
                            Next
                        End If

                        ' The request is sent only if some element is still under /request after
                        ' pruning. Otherwise a bare <response/> becomes the result, so the
                        ' numbered result file still exists for later from references.
                        If Not docNewTemRes.selectSingleNode("/request/*") Is Nothing Then
                            If chbSendCheck.Checked Then
                                ' The preview opens the pre-result file saved before pruning, so
                                ' it still shows any empty elements that were removed.
                                If Not PreviewXml(strSaveFld & "\" & GetFSMark(sAaReq) & "_C-pre-result.xml", rpLang("frmSubstepsTester", 1, 10, 1, False, "", False) & " " & lngPrefixNum & "." & lngSubstNum & "c" & rpLang("frmSubstepsTester", 1, 12, 1, False, "", False) & " " & strActionPart & "  -  " & rpLang("frmSubstepsTester", 1, 13, 1, False, "", False) & " (" & objSubstepNode.getAttribute("temp") & ")") Then Exit Sub
                            End If

                            objSavednode = rpU.AstQuavarelClient.GetXMLFromServer(docNewTemRes.documentElement, "", False, False, False, Nothing, False, "")
                            ' The raised error is caught by the substep Catch, which reports the
                            ' substep and ends the run.
                            If objSavednode Is Nothing Then Err.Raise(1, rpLang("frmSubstepsTester", 1, 2, 1, False, "", False))
                            docNewTemRes = New MSXML2.DOMDocument60
                            ' The returned response node becomes the root of a new document that
                            ' replaces the transform output.
                            Call docNewTemRes.appendChild(objSavednode)
                        Else
                            docNewTemRes = New MSXML2.DOMDocument60
                            docNewTemRes.async = False
                            docNewTemRes.loadXML("<response/>")
                        End If

                        ' A type attribute on the substep is copied onto the response root
                        ' whenever the substep has one.
                        If Not objSubstepNode.getAttributeNode("type") Is Nothing Then docNewTemRes.documentElement.setAttribute("type", GetAttrib(objSubstepNode, "type"))

                        If GetAttrib(objSubstepNode, "remove-from-response") = "true" Then
                            docSavedSubstepSource = New MSXML2.DOMDocument60
                            ' With remove-from-response="true", the first child of the response
                            ' root becomes the new root, which drops the wrapper element.
                            Call docSavedSubstepSource.appendChild(docNewTemRes.documentElement.firstChild)
                            docNewTemRes = docSavedSubstepSource
                        End If

                        docNewTemRes.save(strSaveFld & "\" & GetFSMark(sAaReq) & "_C-result.xml")
                        If chbResponseCheck.Checked Then If Not PreviewXml(strSaveFld & "\" & GetFSMark(sAaReq) & "_C-result.xml", rpLang("frmSubstepsTester", 1, 10, 1, False, "", False) & " " & lngPrefixNum & "." & lngSubstNum & "c" & rpLang("frmSubstepsTester", 1, 12, 1, False, "", False) & " " & strActionPart & "  -  " & rpLang("frmSubstepsTester", 1, 14, 1, False, "", False) & " (" & objSubstepNode.getAttribute("temp") & ")") Then Exit Sub
                    End If

                    ' With status="true", a response whose root has status="error" ends the run.
                    ' The message changes when stop-only is "true".
                    If rpU.GetAttribute(objSubstepNode, "status") = "true" Then
                        If rpU.GetAttribute(docNewTemRes.documentElement, "status") = "error" Then MsgBox(rpLang("frmSubstepsTester", 1, 17, 1, False, "", False) & IIf(rpU.GetAttribute(docNewTemRes.documentElement, "stop-only") = "true", rpLang("frmSubstepsTester", 1, 17, 2, False, "", False), rpLang("frmSubstepsTester", 1, 3, 1, False, "", False))) : Exit Sub

                    End If
                Catch ex As Exception
                    ' Any exception in a substep shows the substep XML and the full exception
                    ' text, and no further substeps run.
                    MsgBox(rpLang("frmSubstepsTester", 1, 18, 1, False, "", False) & objSubstepNode.xml & vbCrLf & rpLang("frmSubstepsTester", 1, 18, 2, False, "", False) & ex.ToString)
                    Exit Sub
                End Try
            Next
        Next
        MsgBox(" ***   Hotovo.  ***  ")
    End Sub

    ''' <summary>
    ''' An empty path returns False without a dialog, and callers treat that as a stop.
    ''' </summary>
    Private Function PreviewXml(strRef As String, Optional ByVal strCaption As String = "") As Boolean
        ' Returns TRUE if "Run" was pushed by the user on the GUI

        PreviewXml = False

        If strRef = "" Then

        Else

            ' Here start procedure of manual skiping of the transformations
            With New frmAstPreview
                .XmlRefToPreview = strRef
                .Caption = strCaption
                .ShowDialog()
                If .Result = "run" Then PreviewXml = True
            End With

        End If

    End Function

    ''' <summary>
    ''' Pads each part of a step mark to two characters so that file names sort in order. "4-12"
    ''' becomes "04-12", "10-3" becomes "10-03" and "7" becomes "07". Only one-character parts are
    ''' padded, and an empty mark gives "".
    ''' </summary>
    Private Function GetFSMark(ByRef strSsMark As String) As String

        ' Returns the filesystemmark like this: 4-2 -> 04-02
        ' in order to correct make alphabetical order of files lying in the response folder

        Dim aRefs() As String
        GetFSMark = ""
        If strSsMark <> "" Then
            aRefs = Split(strSsMark, "-")
            If Len(aRefs(0)) = 1 Then aRefs(0) = "0" & aRefs(0)
            If UBound(aRefs) > 0 Then If Len(aRefs(1)) = 1 Then aRefs(1) = "0" & aRefs(1)
            GetFSMark = Join(aRefs, "-")
        End If

    End Function

    ''' <summary>
    ''' Returns "" whenever reading the attribute throws, for example when the element is Nothing.
    ''' </summary>
    Private Function GetAttrib(ByRef objElem As MSXML2.IXMLDOMElement, ByRef strName As String) As String

        GetAttrib = ""

        Try
            GetAttrib = objElem.getAttribute(strName)
        Catch ex As Exception
        End Try

    End Function

    ''' <summary>
    ''' Loads the template and rewrites its params from strParams and sRestApi. It then transforms
    ''' objDom into a new document and saves the rewritten template when a path is given. The result
    ''' object is returned even after a failure, in which case it has no root element; btnRun_Click
    ''' checks for that.
    ''' </summary>
    Private Function TransformDoc(ByRef objDom As MSXML2.DOMDocument60, ByRef strTemDestin As String, Optional ByRef strSaveTemAs As String = "", Optional ByRef strParams(,) As String = Nothing, Optional ByRef sRestApi As restApi = Nothing) As MSXML2.DOMDocument60

        Dim objTem As New MSXML2.DOMDocument60
        Dim objWriter As New MSXML2.DOMDocument60
        Dim objResult As New MSXML2.DOMDocument60
        Dim lngPrmNum As Long
        Dim nodeParam As MSXML2.IXMLDOMElement

        TransformDoc = objResult

        Try
            With objTem : .async = False : .load(strTemDestin) : End With

            ' Passing of the SOAP-action invocation parameters into the called substep template params
            If Not strParams Is Nothing Then
                For lngPrmNum = 0 To UBound(strParams, 1)
                    ' Matches a top-level param or variable that already has a select. The value
                    ' is wrapped in single quotes so select becomes a string literal: ("phase",
                    ' "a") gives select="'a'". A value containing a single quote would break that
                    ' literal.
                    nodeParam = objTem.selectSingleNode("/*/*[(local-name()='param' or local-name()='variable') and @name='" & strParams(CInt(lngPrmNum), 0) & "' and @select]")
                    If Not nodeParam Is Nothing Then nodeParam.setAttribute("select", "'" & strParams(CInt(lngPrmNum), 1) & "'")
                Next
            End If

            ' Inserts the REST API parameters: where, sort and page
            If sRestApi.sWhereSql <> "" Then
                nodeParam = objTem.selectSingleNode("/*/*[(local-name()='param') and @name='_where']")
                If Not nodeParam Is Nothing Then
                    ' select is removed so that the element's text content, which is the injected
                    ' SQL, becomes the param's value under XSLT rules.
                    If Not nodeParam.getAttributeNode("select") Is Nothing Then nodeParam.removeAttribute("select")
                    nodeParam.text = sRestApi.sWhereSql
                End If
            End If

            If sRestApi.sSortSql <> "" Then
                nodeParam = objTem.selectSingleNode("/*/*[(local-name()='param') and @name='_sort']")
                If Not nodeParam Is Nothing Then
                    If Not nodeParam.getAttributeNode("select") Is Nothing Then nodeParam.removeAttribute("select")
                    nodeParam.text = sRestApi.sSortSql
                End If
            End If

            If sRestApi.sPageSql <> "" Then
                nodeParam = objTem.selectSingleNode("/*/*[(local-name()='param') and @name='_page']")
                If Not nodeParam Is Nothing Then
                    If Not nodeParam.getAttributeNode("select") Is Nothing Then nodeParam.removeAttribute("select")
                    nodeParam.text = sRestApi.sPageSql
                End If
            End If

        Catch ex As Exception
            ' A template that fails here returns the empty result and saves no temp file.
            MsgBox("Načtení šablony " & strTemDestin & " se nezdařilo. " & ex.Message) : Exit Function
        End Try

        ' Enables external resolution, the document() function and embedded script on the template
        ' before the transform runs.
        SetDomExternalsPoprs(objTem)
        Try
            objDom.transformNodeToObject(objTem, objResult)
        Catch ex As Exception
            MsgBox(vbCrLf & rpLang("frmSubstepsTester", 2, 1, 1, False, "", False) & vbCrLf & Err.Description & vbCrLf & Err.HelpContext & vbCrLf & objResult.parseError.reason & vbCrLf & objResult.parseError.srcText)
        End Try

        ' A parse error in the result is reported, but the function continues and still saves the
        ' template.
        If objResult.parseError.errorCode <> 0 Then MsgBox(rpLang("frmSubstepsTester", 2, 2, 1, False, "", False) & vbCrLf & objResult.parseError.reason & vbCrLf & rpLang("frmSubstepsTester", 2, 3, 1, False, "", False) & objResult.parseError.line & rpLang("frmSubstepsTester", 2, 3, 2, False, "", False) & objResult.parseError.linepos & vbCrLf & "XML:" & vbCrLf & objResult.parseError.srcText)
        ' The template is saved after the transform and holds the injected values. btnRun_Click
        ' stores it as the _B-temp.xsl stage file.
        If strSaveTemAs <> "" Then objTem.save(strSaveTemAs)

    End Function

    Public Sub SetDomExternalsPoprs(ByRef objDom As MSXML2.DOMDocument60)

        ' objDom is ByRef, so a new document created here replaces the caller's Nothing.
        If objDom Is Nothing Then objDom = New MSXML2.DOMDocument60

        objDom.resolveExternals = True
        Call objDom.setProperty("AllowDocumentFunction", True)
        Call objDom.setProperty("ResolveExternals", True)
        Call objDom.setProperty("AllowXsltScript", True)

    End Sub

    ''' <summary>
    ''' Reads from the first child of the settings root, which is the active init. Any failure gives
    ''' "".
    ''' </summary>
    Private Function GetInitProperty(strPropName As String) As String
        Dim objInitElem As MSXML2.IXMLDOMElement

        Try
            objInitElem = mobjWorkDom.documentElement.firstChild
            GetInitProperty = objInitElem.getAttribute(strPropName)
        Catch ex As Exception
            GetInitProperty = ""
        End Try

    End Function

    ''' <summary>
    ''' Same as GetInitProperty, but reads the second child of the settings root.
    ''' </summary>
    Private Function GetLboInitProperty(strPropName As String) As String
        Dim objInitElem As MSXML2.IXMLDOMElement

        Try
            objInitElem = mobjWorkDom.documentElement.firstChild.nextSibling
            GetLboInitProperty = objInitElem.getAttribute(strPropName)
        Catch ex As Exception
            GetLboInitProperty = ""
        End Try

    End Function

    ''' <summary>
    ''' Writes to the active init; errors are silently ignored.
    ''' </summary>
    Private Sub SetInitProperty(strPropName As String, ByRef strPropValue As String)
        Dim objInitElem As MSXML2.IXMLDOMElement

        Try
            objInitElem = mobjWorkDom.documentElement.firstChild
            objInitElem.setAttribute(strPropName, strPropValue)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' With blnReadForm, every control value is copied into the active init first. Without it, only
    ''' the current document is saved. A failed save shows the settings path.
    ''' </summary>
    Private Sub SaveInitSets(Optional ByVal blnReadForm As Boolean = False)
        Try
            If blnReadForm Then
                SetInitProperty("action-folder", txtActionFolder.Text)
                SetInitProperty("build", txtBuildFld.Text)
                SetInitProperty("soap-req-file", txtRequestDestin.Text)
                SetInitProperty("output-folder", txtOutputFolder.Text)
                SetInitProperty("server", txtServerAdr.Text)
                SetInitProperty("check-sends", CStr(IIf(chbSendCheck.Checked, "true", "false")))
                SetInitProperty("check-inputs", CStr(IIf(chbInputCheck.Checked, "true", "false")))
                SetInitProperty("check-outputs", CStr(IIf(chbOutputCheck.Checked, "true", "false")))
                SetInitProperty("check-responses", CStr(IIf(chbResponseCheck.Checked, "true", "false")))
                SetInitProperty("form-call", CStr(IIf(chbFormCall.Checked, "true", "false")))
                SetInitProperty("rest-api-call", CStr(IIf(chbRestApiCall.Checked, "true", "false")))
                SetInitProperty("rest-api-filter", txtRestApiFilter.Text)

            End If

            mobjWorkDom.save(SettsFileRef)
        Catch ex As Exception
            MsgBox(rpLang("frmSubstepsTester", 2, 4, 1, False, "", False) & SettsFileRef & rpLang("frmSubstepsTester", 2, 4, 2, False, "", False))
        End Try

    End Sub

    ''' <summary>
    ''' In single mode, builds the server list from the distinct, non-empty server values of all
    ''' inits, and the folder list from inits whose server matches the active one. In shared mode,
    ''' finds or creates the init for the default server and moves it to the front. In both modes it
    ''' then loads every control from the active init.
    ''' </summary>
    Private Sub RefreschProps()
        Dim strAllServers() As String = {}
        Dim anActionFormats() As String = {}
        Dim strServer As String
        Dim strFound As String
        Dim collServers As MSXML2.IXMLDOMNodeList
        Dim nodeParam As MSXML2.IXMLDOMElement
        Dim nodeInit As MSXML2.IXMLDOMElement
        Dim nLacc As Long
        Dim bNotAddDuplicity As Boolean
        Dim bOnlyNoneEmpty As Boolean
        Dim bAsFirstRedim As Boolean

        mblnDrivs = False

        txtServerAdr.Items.Clear()
        txtActionFolder.Items.Clear()

        If rpU.AstSingleMode Then

            collServers = mobjWorkDom.documentElement.selectNodes("init")
            ' The active server decides which action folders are offered.
            strServer = GetInitProperty("server")

            For Each nodeInit In collServers
                nodeParam = nodeInit
                strFound = GetAttrib(nodeParam, "server")
                bNotAddDuplicity = True : bOnlyNoneEmpty = True : bAsFirstRedim = False
                AddStringToArray(strAllServers, strFound, bNotAddDuplicity, bOnlyNoneEmpty, bAsFirstRedim)
                If strFound = strServer Then
                    strFound = GetAttrib(nodeParam, "action-folder")
                    bAsFirstRedim = True : bOnlyNoneEmpty = True : bNotAddDuplicity = False
                    ' The arguments are passed by position, so True goes to blnNotAddDuplicity and
                    ' False to blnAsFirstRedim. Folders are therefore appended without duplicates.
                    AddStringToArray(anActionFormats, strFound, bAsFirstRedim, bOnlyNoneEmpty, bNotAddDuplicity)
                End If

            Next

            ' An empty {} array has UBound -1, so these loops add nothing.
            For nLacc = 0 To UBound(strAllServers) : txtServerAdr.Items.Add(strAllServers(CInt(nLacc))) : Next
            For nLacc = 0 To UBound(anActionFormats) : txtActionFolder.Items.Add(anActionFormats(CInt(nLacc))) : Next

            txtServerAdr.Visible = True
            lblServerAdr.Visible = False

        Else

            nodeInit = mobjWorkDom.documentElement.selectSingleNode("init[@server='" & rpU.AstDefServerAddress & "']")
            ' AddNewTest prompts for an action name. If that prompt is cancelled, nodeInit stays
            ' Nothing and the controls load from whatever init is first.
            If nodeInit Is Nothing And rpU.AstDefServerAddress <> "" Then nodeInit = AddNewTest(True)

            If Not nodeInit Is Nothing Then
                ' insertBefore moves an existing node, so the matched init becomes the first child
                ' and therefore the active one.
                If Not nodeInit.previousSibling Is Nothing Then nodeInit = mobjWorkDom.documentElement.insertBefore(nodeInit, mobjWorkDom.documentElement.firstChild)
            End If
            txtServerAdr.Visible = False
            lblServerAdr.Visible = True
            lblServerAdr.Text = rpU.AstDefServerAddress
            txtServerAdr.Text = rpU.AstDefServerAddress

        End If

        txtBuildFld.Text = GetInitProperty("build")
        txtOutputFolder.Text = GetInitProperty("output-folder")
        txtActionFolder.Text = GetInitProperty("action-folder")
        txtRequestDestin.Text = GetInitProperty("soap-req-file")
        chbSendCheck.Checked = GetInitProperty("check-sends") = "true"
        chbInputCheck.Checked = GetInitProperty("check-inputs") = "true"
        chbOutputCheck.Checked = GetInitProperty("check-outputs") = "true"
        chbResponseCheck.Checked = GetInitProperty("check-responses") = "true"
        chbFormCall.Checked = GetInitProperty("form-call") = "true"
        chbRestApiCall.Checked = GetInitProperty("rest-api-call") = "true"
        txtRestApiFilter.Text = GetInitProperty("rest-api-filter")
        txtRestApiFilter.Enabled = chbRestApiCall.Checked

        mblnDrivs = True

    End Sub

    ''' <summary>
    ''' When no work folder is known, asks for one. An empty answer or a folder that does not exist
    ''' ends the application.
    ''' </summary>
    Friend ReadOnly Property SettsFileRef() As String
        Get
            Dim sRef As String = ""
            sRef = rpU.AstWorkFld

            If sRef = "" Then
                sRef = InputBox(rpLang("frmSubstepsTester", 2, 5, 1, False, "", False), "SOAP-tester")
                If sRef = "" Then End
                If Dir$(sRef, FileAttribute.Directory) = "" Then MsgBox(rpLang("frmSubstepsTester", 2, 6, 1, False, "", False)) : End
                rpU.AstWorkFld = sRef
            End If

            Return rpU.AstWorkFld & "\" & SETTS_FILE
        End Get
    End Property

    ''' <summary>
    ''' UBound on an uninitialized array raises, and the zero handler then creates a one-element
    ''' array. For example, adding "x" to Nothing gives {"x"}. blnAsFirstRedim replaces any content
    ''' with the single new element.
    ''' </summary>
    Private Sub AddStringToArray(ByRef strArray() As String, ByRef strAdding As String, Optional ByRef blnNotAddDuplicity As Boolean = False, Optional ByRef blnOnlyNoneEmpty As Boolean = False, Optional ByRef blnAsFirstRedim As Boolean = False)
        Dim nLacc As Integer

        If strAdding = "" And blnOnlyNoneEmpty Then Exit Sub
        On Error GoTo zero

        ' Checks in duplicity
        If blnNotAddDuplicity Then
            For nLacc = 0 To UBound(strArray) : If strArray(nLacc) = strAdding Then Exit Sub
            Next
        End If

        If blnAsFirstRedim Then
            ReDim strArray(0)
        Else
            ReDim Preserve strArray(UBound(strArray) + 1)
        End If
        strArray(UBound(strArray)) = strAdding
        Exit Sub

zero:
        On Error GoTo 0
        ReDim strArray(0)
        strArray(0) = strAdding

    End Sub

    ''' <summary>
    ''' Drops the last delimited segment: "C:\a\b\file.xml" gives "C:\a\b". An empty delimiter, or a
    ''' string without the delimiter, gives "".
    ''' </summary>
    Public Function RemoveLastStep(ByRef strRef As String, Optional ByVal strDelim As String = "\") As String
        Dim arSplRef() As String

        RemoveLastStep = ""

        If strDelim = "" Then
            Exit Function
        End If

        If InStr(1, strRef, strDelim) = 0 Then
            Exit Function
        End If

        arSplRef = Split(strRef, strDelim)
        arSplRef(UBound(arSplRef)) = ""
        RemoveLastStep = Join(arSplRef, strDelim)
        ' Join leaves a trailing delimiter where the last segment was blanked, and this strips it.
        RemoveLastStep = Mid$(RemoveLastStep, 1, Len(RemoveLastStep) - 1)
    End Function

    Private Sub SelectServerAndFolder(strServer As String, strFolder As String)
        Dim collServers As MSXML2.IXMLDOMNodeList
        Dim nodeInit As MSXML2.IXMLDOMElement

        ' Here is selected the relevant server setts from the inits node
        nodeInit = mobjWorkDom.selectSingleNode("/inits/init[" & IIf(strServer = "" And strFolder <> "", "", "@server='" & strServer.Replace("'", "") & "'") & IIf(strServer <> "" And strFolder <> "", " and ", "") & IIf(strFolder = "", "", "@action-folder='" & strFolder.Replace("'", "") & "'") & "]")
        If nodeInit Is Nothing Then Exit Sub

        collServers = mobjWorkDom.documentElement.selectNodes("init")

        If collServers.length > 1 Then
            nodeInit = mobjWorkDom.documentElement.insertBefore(nodeInit, mobjWorkDom.documentElement.firstChild)
        End If

    End Sub

    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click

        AddNewTest()

    End Sub

    ''' <summary>
    ''' Prompts for an action name; an empty answer returns Nothing. The current form is saved
    ''' first, so edits to the previously active init survive, and the new init then becomes active
    ''' by being inserted at the front.
    ''' </summary>
    Private Function AddNewTest(Optional blnSkipRefresh As Boolean = False) As MSXML2.IXMLDOMElement

        Dim strLastReq As String
        Dim strAction As String

        AddNewTest = Nothing
        strAction = InputBox(rpLang("frmSubstepsTester", 2, 7, 1, False, "", False))
        If strAction = "" Then Exit Function

        ' Avoiding error if editing not submited
        SaveInitSets(True)

        AddNewTest = mobjWorkDom.documentElement.insertBefore(mobjWorkDom.createElement("init"), mobjWorkDom.documentElement.firstChild)
        SetInitProperty("build", "")
        SetInitProperty("action-folder", strAction)

        ' The request file and output folder are placed next to the current ones. With
        ' "C:\r\old.xml" and action "orders", the request becomes "C:\r\orders.xml". Text without
        ' a backslash makes RemoveLastStep return "", so the path starts with "\".
        strLastReq = RemoveLastStep(txtRequestDestin.Text, "\")
        SetInitProperty("soap-req-file", strLastReq & "\" & strAction & ".xml")
        strLastReq = RemoveLastStep(txtOutputFolder.Text, "\")
        SetInitProperty("output-folder", strLastReq & "\" & strAction)
        SetInitProperty("server", IIf(rpU.AstSingleMode, txtServerAdr.Text, rpU.AstDefServerAddress))
        SetInitProperty("check-sends", IIf(chbSendCheck.Checked, "true", "false"))
        SetInitProperty("check-inputs", IIf(chbInputCheck.Checked, "true", "false"))
        SetInitProperty("check-outputs", IIf(chbOutputCheck.Checked, "true", "false"))
        SetInitProperty("check-responses", IIf(chbResponseCheck.Checked, "true", "false"))

        SetInitProperty("rest-api-call", "false")
        SetInitProperty("rest-api-filter", "")
        SetInitProperty("form-call", "false")

        ' RefreschProps calls this with blnSkipRefresh set, which avoids calling itself again.
        If Not blnSkipRefresh Then RefreschProps()

    End Function

    Private Sub txtServerAdr_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txtServerAdr.SelectedIndexChanged

        If Not mblnDrivs Then Exit Sub
        ' Moves the first init for the chosen server to the front, then reloads every control from
        ' it.
        SelectServerAndFolder(txtServerAdr.Text, "")
        RefreschProps()

    End Sub

    Private Sub txtServerAdr_TextChanged(sender As Object, e As EventArgs) Handles txtServerAdr.TextChanged

        If Not mblnDrivs Then Exit Sub
        ' dont allow to create a new config via the server textbox, it could be created by button only..
        Dim initDef As MSXML2.IXMLDOMElement = mobjWorkDom.documentElement.selectSingleNode("init[@server='" & txtServerAdr.Text.Replace("'", "") & "']")

        ' if not exist do not allow the user inserts the text manually into the list box
        If initDef Is Nothing Then
            ' Typed text that matches no init renames the active init's server instead of
            ' switching to another configuration.
            SetInitProperty("server", txtServerAdr.Text)
            Exit Sub
        End If

        SelectServerAndFolder(txtServerAdr.Text, "")
        RefreschProps()

    End Sub

    Private Sub txtActionFolder_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txtActionFolder.SelectedIndexChanged

        If Not mblnDrivs Then Exit Sub
        SelectServerAndFolder(txtServerAdr.Text, txtActionFolder.Text)
        RefreschProps()

    End Sub

    Private Sub txtActionFolder_TextChanged(sender As Object, e As EventArgs) Handles txtActionFolder.TextChanged

        If Not mblnDrivs Then Exit Sub
        ' dont allow to create a new config via the server textbox, it could be created by button only..
        Dim initDef As MSXML2.IXMLDOMElement = mobjWorkDom.documentElement.selectSingleNode("init[@server='" & txtServerAdr.Text.Replace("'", "") & "' and @action-folder='" & txtActionFolder.Text.Replace("'", "") & "']")

        ' if not exist do not allow the user inserts the text manually into the list box
        If initDef Is Nothing Then
            ' Likewise, a folder name that matches no init for this server renames the active
            ' init's action folder.
            SetInitProperty("action-folder", txtActionFolder.Text)
            Exit Sub
        End If

        SelectServerAndFolder(txtServerAdr.Text, txtActionFolder.Text)
        RefreschProps()

    End Sub
#Enable Warning IDE1006 ' Naming Styles

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        mobjWorkDom.async = False
        ' A load failure falls into the Catch, which builds a default document with one init so
        ' that the settings calls have an active element.
        Try
            If Not mobjWorkDom.load(SettsFileRef) Then Err.Raise(1,, "Nenačtená nastavení " & SettsFileRef)
        Catch ex As Exception

            ' Here is created empty init file, if not exists ... 
            mobjWorkDom.loadXML("<?xml version='1.0' encoding='utf-8'?><inits><init action-folder='' build='' soap-req-file='' output-folder='' server='' check-sends='false' check-responses='false' check-inputs='false' check-outputs='false'/></inits>")
            If rpU.AstSingleMode Then MsgBox(rpLang("frmSubstepsTester", 2, 8, 1, False, "", False))
        End Try
        ' Fills the controls and sets mblnDrivs, which allows the change handlers to act from then
        ' on.
        RefreschProps()

    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing

        ' Here you read all user settings and write them back as redefined XML tree
        SaveInitSets(True)

    End Sub

    Private Sub txtRestApiFilter_TextChanged(sender As Object, e As EventArgs) Handles txtRestApiFilter.TextChanged
        If Not mblnDrivs Then Exit Sub
        ' The filter is stored immediately, not only when the settings are saved.
        SetInitProperty("rest-api-filter", txtRestApiFilter.Text)

    End Sub

    Private Sub chbRestApiCall_CheckedChanged(sender As Object, e As EventArgs) Handles chbRestApiCall.CheckedChanged
        If Not mblnDrivs Then Exit Sub
        ' The filter box is editable only while REST calls are enabled.
        txtRestApiFilter.Enabled = chbRestApiCall.Checked
    End Sub

End Class
