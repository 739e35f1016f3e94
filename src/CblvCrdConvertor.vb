' Converts the XDS input, where document definitions nest areas and elements that each name a data
' source, into a DAD output where each document becomes arrays (tables) of fields and key fields.
' Compile drives the run: it loads the XDS and the SQL keyword list and prepares the DAD, fresh or
' pruned in update mode. ParseDocumentDef then walks each definition through ConvertChildren and
' ConvertElem, which call GetSourcePack, GetForeignArray, CreateArray and CreateField. Array ids
' come from the shared counter, and the ids written back onto XDS segments as own-array and
' foreign-array let later segments find arrays made earlier. Identity rules and key orders are
' settled last, and Option Compare Text makes every string = and Like here case-insensitive.
Option Compare Text

Imports MSXML2

''' <summary>
''' Holds the state of one conversion run, since the input XDS, the output DAD, the keyword list and
''' the error object all live on the instance and every method shares them.
''' </summary>
Friend Class CblvCrdConvertor

    ' *************************************************************
    ' * Converts the field conception into the array conception
    ' *************************************************************

    Private Const OwnErrorBase As Decimal = vbObjectError + 151

    ''' <summary>
    ''' Extra error text that ConvertElem sets before some raises; Compile appends it on a new line
    ''' to the stored description, and ConvertElem clears it once the source array is found.
    ''' </summary>
    Private mstrErrDescr As String

    ''' <summary>
    ''' Input XDS, which is written as well as read, because ConvertElem stores own-array and
    ''' foreign-array ids on its segments for later lookups.
    ''' </summary>
    Private mobjInXDS As CdatXDS
    ''' <summary>
    ''' Output DAD built by this run; in update mode it is the loaded previous DAD with changed and
    ''' obsolete documents removed.
    ''' </summary>
    Private mobjOutDAD As CdatDAD
    ''' <summary>
    ''' Keyword list that ConflictNameCorection checks table and field names against.
    ''' </summary>
    Private mobjSqlKeyWords As CdatXML
    Private mobjError As CError

    ''' <summary>
    ''' Longest table name, field name and x-source path seen by CreateArray and CreateField in this
    ''' run; Compile writes them onto the DAD root.
    ''' </summary>
    Private mintMaxTabNmLen As Short
    Private mintMaxXSrcLen As Short
    Private mintMaxFldNmLen As Short

    ''' <summary>
    ''' XDS path of the segment being converted when an error is raised; Compile puts it into the
    ''' error's Reference.
    ''' </summary>
    Private mstrPath As String
    ''' <summary>
    ''' True when the DAD needs building: always for a new DAD, and in update mode only when a
    ''' changed document type was dropped from the DAD or is a real XDS document that is neither a
    ''' view nor a pseudo. It gates all parsing in Compile.
    ''' </summary>
    Private mblnAnyDbType As Boolean

    ''' <summary>
    ''' Last array id handed out; CreateArray raises it before each use, so ids are unique across
    ''' the whole DAD.
    ''' </summary>
    Private mlngArrayCounter As Integer

    ''' <summary>
    ''' What a segment's source attribute resolves to: its kind, its source path with leading "-"
    ''' steps filled in, an inherited foreign array, the DAD document it reads from, whether it
    ''' named that document itself, and whether it has a redirect-ref.
    ''' </summary>
    Private Structure SourcePack
        Public sKind As String
        Public sPath As String
        Public eInhForArr As MSXML2.IXMLDOMElement
        Public eForDadDoc As MSXML2.IXMLDOMElement
        Public bNewDocument As Boolean
        Public bSrcIntf As Boolean
    End Structure

    ''' <summary>
    ''' Only creates the helper objects; nothing is loaded until Compile runs.
    ''' </summary>
    Public Sub New()

        ' Creating objects
        mobjInXDS = New CdatXDS
        mobjOutDAD = New CdatDAD
        mobjSqlKeyWords = New CdatXML
        mobjError = New CError
        mblnAnyDbType = False

    End Sub

    ''' <summary>
    ''' Returns True only when every step succeeds. Steps that report through RpError have their
    ''' error copied into mobjError and return False, while raised errors land in ErrorHandler,
    ''' which fills mobjError and falls off the end, so the default False is returned.
    ''' </summary>
    Public Function Compile() As Boolean

        Dim oRootElm As IXMLDOMElement
        Dim lngNumber As Integer
        Dim strId As String
        Dim strDesc As String

        ' Raised errors from every method called below end up in the handler; the counter set to
        ' 999 below makes the first new array id 1000.
        On Error GoTo ErrorHandler

        'Loading XDS file
        mlngArrayCounter = 999
        mobjInXDS.Load("wash", False)
        ' Load reports failure through RpError rather than a return value, so its number is
        ' checked instead.
        If mobjInXDS.RpError.Number Then
            mobjError.AdoptContent(mobjInXDS.RpError)
            Return False
        End If

        ' Loading Keywords
        If Not mobjSqlKeyWords.Load("syst-sql-key-words", "", "", 0, "", False, False) Then
            mobjError.AdoptContent(mobjSqlKeyWords.RpError)
            Return False
        End If

        'Preparing out DOM
        If Not PrepareOutDad() Then Return False

        'Parsing the XDS DocumentDefs
        If mblnAnyDbType Then

            'Parsing the documentdefs from the XDS and creating arrays.
            ParseDocumentDefs()
            ' A stop request in the wizard and pattern errors are stored in mobjError rather than
            ' raised, so its number is checked after each of these steps.
            If mobjError.Number Then Return False

            'Adding identity conditions and patterns
            SetIdentityCondsAndPatterns()
            ' Identity resolution has to come after array creation, because it reads the own-array
            ' ids stored on XDS segments and the x-ident attributes that CreateField left on
            ' fields.
            If mobjError.Number Then Return False

            'Sorting the key parts
            SetKeyOrders()

            'Putting the converter configuration at the DAD
            oRootElm = mobjOutDAD.DOM.documentElement
            ' The counter is set to 999 before loading, and raised to the largest kept id in update
            ' mode, so this is the last id handed out. Str puts a leading space before a non-negative number, while the
            ' lines below use CStr.
            oRootElm.setAttribute("the-biggest-id", Str(mlngArrayCounter))

            ' Only names created in this run count; kept documents in update mode return early in
            ' ParseDocumentDef without passing through CreateField.
            oRootElm.setAttribute("maxlen_a_table", CStr(mintMaxTabNmLen))
            oRootElm.setAttribute("maxlen_f_name", CStr(mintMaxFldNmLen))
            oRootElm.setAttribute("maxlen_f_x-source", CStr(mintMaxXSrcLen))

        End If


        ' The DAD is saved even when no document was rebuilt.
        mobjOutDAD.Save("version")

        If mobjOutDAD.RpError.Number Then
            mobjError.AdoptContent(mobjOutDAD.RpError)
            Return False
        End If

        Return True

ErrorHandler:

        ' Numbers below OwnErrorBase or above zero did not come from this class and are stored as
        ' 150, with the raw number and description put into the text; numbers in between keep
        ' their own offset and text.
        If Err.Number < OwnErrorBase Or Err.Number > 0 Then

            lngNumber = 150
            strId = Err.Source
            strDesc = rpLang("CblvCrdConvertor", 1, 1, 1, False, "", False) & Err.Number & rpLang("CblvCrdConvertor", 1, 1, 2, False, "", False) & Err.Description

        Else

            lngNumber = Err.Number - vbObjectError
            strId = Err.Source
            strDesc = Err.Description

        End If


        ' Err is cleared before mobjError is filled, so the handled error does not stay pending in
        ' Err.
        Err.Clear()

        With mobjError
            .ClassName = "CblvCrdConvertor"
            ' mstrErrDescr and mstrPath still hold whatever the failing step stored, which adds
            ' context to the message and the reference.
            .Description = strDesc & vbCrLf & mstrErrDescr
            .Number = CShort(lngNumber)
            .ProcedureName = strId
            .Reference = mstrPath
        End With

    End Function

    ''' <summary>
    ''' Chooses between a new DAD and an update of the saved one, and sets mblnAnyDbType. Returns
    ''' False only when the saved DAD cannot be loaded.
    ''' </summary>
    Private Function PrepareOutDad() As Boolean

        Dim eDocTypeElm, eXSDocTypeElem As IXMLDOMElement
        Dim i As Long
        Dim sDeleteXDSDocTypeNames() As String

        mblnAnyDbType = False
        ' In update mode, documents whose type changed are dropped so that ParseDocumentDef
        ' rebuilds them, while documents left in place are kept as they are.
        If rpSettings.ConfigVer.CreationUpdateOnly Then

            If Not mobjOutDAD.Load("version", True) Then
                mobjError.AdoptContent(mobjOutDAD.RpError)
                Return False
            End If

            ' Kept documents hold their arrays, so new ids continue after the largest one.
            For Each eDocTypeElm In mobjOutDAD.DOM.selectNodes("//array[@id]")
                ' Kept documents keep their arrays, so the counter moves past the largest kept id.
                ' With ids 1000 to 1042 kept, the first new array gets id 1043.
                If CInt(eDocTypeElm.getAttribute("id")) > mlngArrayCounter Then mlngArrayCounter = CInt(eDocTypeElm.getAttribute("id"))
            Next

            ' The loop below assumes this returns an array; each name in it is looked up first in
            ' the DAD and then in the XDS.
            sDeleteXDSDocTypeNames = rpSettings.ConfigVer.ChangedDocTypes

            For i = 0 To UBound(sDeleteXDSDocTypeNames)

                ' A changed document that already exists in the DAD is removed, and the removal
                ' alone is enough to mark the DAD as changed.
                eDocTypeElm = mobjOutDAD.SelectSingleNode("/DAD/*/document[@name='" & sDeleteXDSDocTypeNames(i) & "']")
                If Not eDocTypeElm Is Nothing Then

                    eDocTypeElm.parentNode.removeChild(eDocTypeElm)
                    mblnAnyDbType = True

                Else

                    ' A changed type that is missing from the DAD still counts as a change when
                    ' its XDS definition has neither view-of nor pseudo text, because such a
                    ' definition produces arrays.
                    eXSDocTypeElem = mobjInXDS.SelectSingleNode(rXdU.XdsFinalDocRef & "[name='" & sDeleteXDSDocTypeNames(i) & "']")
                    If rpU.GetChildNdText(eXSDocTypeElem, "view-of") = "" And rpU.GetChildNdText(eXSDocTypeElem, "pseudo") = "" Then
                        mblnAnyDbType = True
                    End If

                End If

            Next

            ' Delete all obsolete documents
            For Each eDocTypeElm In mobjOutDAD.SelectNodes("/DAD/*/document[@name]")
                ' DAD documents whose name no longer matches any XDS definition are removed,
                ' whatever their state.
                If mobjInXDS.SelectSingleNode(rXdU.XdsFinalDocRef & "[name='" & eDocTypeElm.getAttribute("name") & "']") Is Nothing Then _
                    eDocTypeElm.parentNode.removeChild(eDocTypeElm)
            Next

            'Delete all updating attributes
            For Each eDocTypeElm In mobjOutDAD.DOM.selectNodes(rDdU.DadDocRef & "[@updating]")

                ' Updating marks left by the previous run are cleared; ParseDocumentDef sets them
                ' again on the documents it rebuilds in this run.
                eDocTypeElm.removeAttribute("updating")

            Next

        Else

            ' A new DAD always needs every document built.
            mobjOutDAD.SetAsNew()
            mblnAnyDbType = True

        End If

        Return True

    End Function

    ''' <summary>
    ''' Holds the last error stored by Compile or by any step it called; its Number stays zero on
    ''' success.
    ''' </summary>
    Public ReadOnly Property RpError() As CError

        Get
            RpError = mobjError

        End Get

    End Property

    ''' <summary>
    ''' Turns the temporary x-ident attributes that CreateField left on identity fields into their
    ''' final identity text. Pattern references become segment ids, and condition references become
    ''' sibling field names. On an unresolved reference it stores an error in mobjError and returns,
    ''' leaving the remaining fields untouched.
    ''' </summary>
    Private Sub SetIdentityCondsAndPatterns()

        Dim fldElm As IXMLDOMElement
        Dim nliPatternFlds As IXMLDOMNodeList
        Dim nliConditionFlds As IXMLDOMNodeList

        Dim sNames() As String
        Dim sNulls() As String
        Dim sCondFieldName As String
        Dim sCondTableName As String
        Dim sIdentity As String
        Dim sRefNameOrig As String
        Dim lLeng As Long
        Dim lPoz As Long
        Dim segSource As IXMLDOMElement
        Dim segTarget As IXMLDOMElement
        Dim bInserted As Boolean

        bInserted = False

        'Seting the condition attributes into DAD
        nliConditionFlds = mobjOutDAD.DOM.selectNodes("/*/DocumentGroup/document/array/field[@x-ident-cond-ref]")
        nliPatternFlds = mobjOutDAD.DOM.selectNodes("/*/DocumentGroup/document/array/field[@x-ident-pattern-refs[.!='']]")

        ' Nothing to do means no wizard item is shown either.
        If nliConditionFlds.length = 0 And nliPatternFlds.length = 0 Then Return

        ' DoEvents lets the wizard repaint during the long run.
        frmMain.WizardAddDoneItem(rpLang("CblvCrdConvertor", 1, 2, 1, False, "", False))
        Application.DoEvents()

        ' Creating attribute "identity" in the DAD
        For Each fldElm In nliPatternFlds

            'Pattern seting
            sIdentity = ""
            ' Each field starts clean; segTarget is filled by the first CheckXdsRefTargetSegment
            ' call from the field's own x-source and reused for the field's later references.
            segTarget = Nothing
            bInserted = False
            sNames = rpU.SplitVB6(CStr(fldElm.getAttribute("x-ident-pattern-refs")), ",")
            sNulls = rpU.SplitVB6(CStr(fldElm.getAttribute("x-ident-pattern-nulls")), ",")
            ' Placement is 1-based and puts the IDENTITY part before the reference in that
            ' position; zero or a missing value leaves it to be appended at the end.
            lPoz = rpU.ConvAttrToLngLng(fldElm, "x-ident-pattern-id-placement")
            ' Holds the text CreateField wrote, such as "[P],IDENTITY(1,1)"; the part after the
            ' comma is what gets moved in among the segment ids.
            sCondFieldName = CStr(fldElm.getAttribute("identity"))

            For lLeng = 0 To UBound(sNames)

                ' Example: refs "x,y" with segment ids 15 and 17, nulls "true," and placement 2
                ' give "+15", then "+15,IDENTITY(1,1)", then "+15,IDENTITY(1,1),17".
                If Not bInserted And lLeng = lPoz - 1 Then

                    sIdentity = sIdentity & IIf(sIdentity = "", "", ",") & rpU.SubstrAfter(sCondFieldName, ",")
                    bInserted = True

                End If

                segSource = CheckXdsRefTargetSegment(fldElm, sNames(lLeng), segTarget)
                ' The error was already stored by CheckXdsRefTargetSegment, so the method just
                ' stops.
                If segSource Is Nothing Then Return
                ' A pattern may only use segments that live in the same array as the identity
                ' field; a segment from another array stops the method with error 193.
                If segTarget.getAttribute("own-array") <> segSource.getAttribute("own-array") Then

                    With mobjError
                        .ClassName = "CblvCrdConvertor"
                        .Description = rpLang("CblvCrdConvertor", 4, 3, 1, False, "", False) & sNames(lLeng)

                        .Number = 193
                        .Reference = rXdU.XdsFinalDocRef & rXdU.GetSegmentReferenceInDocument(segSource)
                    End With
                    Return
                End If

                ' A "+" marks a segment whose matching nulls entry is "true"; the id comes from
                ' the referenced XDS segment.
                sIdentity = sIdentity & IIf(sIdentity = "", "", ",") & IIf(rpU.GetArrItemText(sNulls, lLeng) = "true", "+", "") & CStr(rpU.ConvAttrToLngLng(segSource, "id"))

            Next lLeng

            ' The temporary attributes are removed once used, so they never reach the saved DAD.
            If sNames.Length > 0 Then fldElm.removeAttribute("x-ident-pattern-refs")
            If sNulls.Length > 0 Then fldElm.removeAttribute("x-ident-pattern-nulls")
            If lPoz > 0 Then fldElm.removeAttribute("x-ident-pattern-id-placement")

            ' Only pattern identities start with "[". Uuid and plain start,step identities keep
            ' their text, and only the temporary attributes are dropped.
            If rpU.StartsWith(sCondFieldName, "[") And sIdentity <> "" Then

                ' The bracket part stays first. With placement 2 the result is
                ' "[P],+15,IDENTITY(1,1),17", and without placement the IDENTITY part follows the
                ' ids: "[P],15,17,IDENTITY(1,1)".
                fldElm.setAttribute("identity", rpU.SubstrBefore(sCondFieldName, ",") & "," & sIdentity & IIf(Not bInserted, "," & rpU.SubstrAfter(sCondFieldName, ","), ""))

            End If

        Next fldElm

        'Condition seting
        For Each fldElm In nliConditionFlds

            ' Runs after the pattern loop, so a field with both gets its condition placed after
            ' the already rebuilt bracket part.
            sRefNameOrig = CStr(fldElm.getAttribute("x-ident-cond-ref"))
            segSource = CheckXdsRefTargetSegment(fldElm, sRefNameOrig)
            If segSource Is Nothing Then Return

            ' The condition must point at a segment that has a field in the same array as the
            ' identity field, matched by x-source; that field's name is used in the condition.
            sCondFieldName = rpU.GetAttribute(fldElm.selectSingleNode("../field[@x-source='" & rXdU.GetSegmentReferenceInDocument(segSource) & "']"), "name")

            ' No sibling field for the condition segment stops the method with error 193, naming
            ' the reference, the field and the table.
            If sCondFieldName = "" Then

                sCondTableName = rpU.GetAttribute(fldElm.parentNode.parentNode, "name")
                With mobjError
                    .ClassName = "CblvCrdConvertor"
                    .Description = rpLang("CblvCrdConvertor", 1, 3, 1, False, "", False) + fldElm.getAttribute("x-ident-cond-ref") + rpLang("CblvCrdConvertor", 1, 3, 2, False, "", False) + fldElm.getAttribute("x-source") + rpLang("CblvCrdConvertor", 1, 3, 3, False, "", False) + sCondTableName + rpLang("CblvCrdConvertor", 1, 3, 4, False, "", False)
                    .Number = 193
                    .Reference = rXdU.XdsFinalDocRef & "[name='" & sCondTableName & "']/content" & rXdU.ConvertSimpRefToXDSPath(CStr(fldElm.getAttribute("x-source")), False)
                End With
                Return

            End If

            sIdentity = CStr(fldElm.getAttribute("identity"))
            ' Builds "name=value", such as "KIND=3".
            sCondFieldName = sCondFieldName & "=" & fldElm.getAttribute("x-ident-cond-val")

            If rpU.StartsWith(sIdentity, "[") Then

                ' Pattern identity: the condition goes right after the bracket part, so
                ' "[P],IDENTITY(1,1)" becomes "[P],KIND=3,IDENTITY(1,1)".
                fldElm.setAttribute("identity", rpU.SubstrBefore(sIdentity, ",") & "," & sCondFieldName & "," & rpU.SubstrAfter(sIdentity, ","))

            Else

                ' Plain identity: "1,1," from CreateField ends with a comma, so the condition is
                ' appended as "1,1,KIND=3".
                fldElm.setAttribute("identity", sIdentity & sCondFieldName)

            End If

            fldElm.removeAttribute("x-ident-cond-val")
            fldElm.removeAttribute("x-ident-cond-ref")

        Next fldElm
        frmMain.WizardChangeLastItem(rpLang("CblvCrdConvertor", 1, 4, 1, False, "", False))
        Application.DoEvents()

    End Sub

    ''' <summary>
    ''' Builds DAD documents for the selected XDS definitions, then clears the working state marks.
    ''' A stop request in the wizard stores error 007 and returns at the next item.
    ''' </summary>
    Private Sub ParseDocumentDefs()

        Dim eFldXdsDocDoc As IXMLDOMElement
        Dim nliXdsDocumentDefs As IXMLDOMNodeList

        ' Creating of arrays
        nliXdsDocumentDefs = mobjInXDS.DOM.selectNodes(rXdU.XdsFinalDocRef & rpSettings.ConfigVer.UpdateCondition & "[not(view-of[.!='']) and not(pseudo[.!='none' and .!=''])]")

        ' The selection is the configured update condition, minus views (non-empty view-of) and
        ' pseudo definitions other than "none"; ParseDocumentDef may still pull in other
        ' definitions when a source names them.
        For Each eFldXdsDocDoc In nliXdsDocumentDefs

            frmMain.WizardChangeLastItem(rpLang("CblvCrdConvertor", 1, 5, 1, False, "", False) & eFldXdsDocDoc.selectSingleNode("name").text & rpLang("CblvCrdConvertor", 1, 5, 2, False, "", False))
            ' Definitions carrying any x-state attribute are skipped; only the wizard text is
            ' updated for them.
            If eFldXdsDocDoc.getAttributeNode("x-state") Is Nothing Then
                ParseDocumentDef(eFldXdsDocDoc)
            End If
            Application.DoEvents()

            If rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(bdGenerateError007())
                Return
            End If
        Next

        'Resetting states
        For Each eFldXdsDocDoc In mobjOutDAD.DOM.selectNodes("//document")

            ' The processing/done marks are only needed while documents may reference each other
            ' during this run, so they are removed from every document before saving.
            eFldXdsDocDoc.removeAttribute("state")
            Application.DoEvents()

            If rpFrmLdr.WizardStopEvent Then
                mobjError.AdoptContent(bdGenerateError007())
                Return
            End If

        Next

    End Sub

    ''' <summary>
    ''' Resolves a pattern or condition reference of a DAD field to an XDS segment; on failure it
    ''' stores error 193 and returns Nothing. oSegmentElem gives back, or takes in, the segment
    ''' behind the field's own x-source, which relative references start from.
    ''' </summary>
    Private Function CheckXdsRefTargetSegment(ByRef oFieldElm As IXMLDOMElement, ByVal sRef As String, Optional ByRef oSegmentElem As IXMLDOMElement = Nothing) As IXMLDOMElement

        ' An empty reference or a missing field returns Nothing without storing an error.
        If oFieldElm Is Nothing Or sRef = "" Then Exit Function

        Dim sMnPath, sSPath As String

        ' The field's array is a child of the DAD document element, so the parent's parent gives
        ' the document name that finds the XDS definition's content.
        sMnPath = rXdU.XdsFinalDocRef & "[name='" & rpU.GetAttribute(oFieldElm.parentNode.parentNode, "name") & "']/content"

        If oSegmentElem Is Nothing Then

            sSPath = sMnPath & rXdU.ConvertSimpRefToXDSPath(CStr(oFieldElm.getAttribute("x-source")), False)

            Try
                oSegmentElem = mobjInXDS.SelectSingleNode(sSPath)
                ' Err.Raise turns a failed lookup into an exception, so a missing node and a
                ' failing query both go to the same Catch.
                If oSegmentElem Is Nothing Then Err.Raise(0)
            Catch ex As Exception
                With mobjError
                    .ClassName = "CblvCrdConvertor"
                    .Description = rpLang("CblvCrdConvertor", 4, 2, 1, False, "", False) & oFieldElm.getAttribute("x-source")
                    .Number = 193
                    .Reference = sSPath
                End With
                Exit Function
            End Try
        End If

        ' References starting with "/" are resolved from the document content; any other reference
        ' is resolved relative to the field's own segment.
        If sRef.Substring(0, 1) = "/" Then
            'is absolute
            Try
                CheckXdsRefTargetSegment = mobjInXDS.SelectSingleNode(sMnPath & rXdU.ConvertSimpRefToXDSPath(sRef, False))
                If CheckXdsRefTargetSegment Is Nothing Then Err.Raise(0)
            Catch
                With mobjError
                    .ClassName = "CblvCrdConvertor"
                    .Description = rpLang("CblvCrdConvertor", 4, 2, 1, False, "", False) & sRef
                    .Number = 193
                    .Reference = sMnPath & rXdU.ConvertSimpRefToXDSPath(sRef, False)
                End With
            End Try
        Else

            Try
                CheckXdsRefTargetSegment = CType(oSegmentElem.selectSingleNode(rXdU.ConvertReferenceToXDSPath(sRef, False, False)), MSXML2.IXMLDOMElement)
                If CheckXdsRefTargetSegment Is Nothing Then Err.Raise(0)
            Catch ex As Exception
                With mobjError
                    .ClassName = "CblvCrdConvertor"
                    .Description = rpLang("CblvCrdConvertor", 4, 2, 1, False, "", False) & sRef
                    .Number = 193
                    .Reference = rXdU.GetSegmentWayInXDS(oSegmentElem) & rXdU.ConvertSimpRefToXDSPath(sRef, False)
                End With
            End Try

        End If

    End Function

    ''' <summary>
    ''' Builds the DAD document for one XDS definition and returns it, or returns the existing one
    ''' by name. Because GetSourcePack calls it on demand for referenced documents, and the new
    ''' document element is appended before its children are converted, a second call for a document
    ''' still in progress returns the partial element instead of recursing.
    ''' </summary>
    Private Function ParseDocumentDef(ByRef eXdsDoc As IXMLDOMElement) As IXMLDOMElement

        Dim eGroup, eShort, eSection, eTempArr, eContent As IXMLDOMElement
        Dim eAElement, eElement, eSourceElem As IXMLDOMElement
        Dim nlAElement As IXMLDOMNodeList
        Dim sPath As String
        Dim sShort As String
        Dim sParentName As String
        Dim sDefaultValue As String
        Dim sDocId As String
        Dim iAElems As Short
        Dim row As SourcePack

        ' Both group and id are required; a missing id already fails on this line, while a missing
        ' group raises 151.
        eGroup = eXdsDoc.selectSingleNode("child::group")
        sDocId = eXdsDoc.selectSingleNode("child::id").text
        If eGroup Is Nothing Then

            Err.Raise(vbObjectError + 151, "ParseDocumentDef", rpLang("CblvCrdConvertor", 1, 6, 1, False, "", False) + eXdsDoc.getElementsByTagName("name").item(0).text + rpLang("CblvCrdConvertor", 1, 6, 2, False, "", False))

        End If

        ' Documents are grouped by the group text before its first comma, and a missing
        ' DocumentGroup is created at the end of the DAD.
        eSection = mobjOutDAD.DOM.selectSingleNode("/DAD/DocumentGroup[@name='" & rpU.SubstrBefore(eGroup.text, ",") & "']")
        If eSection Is Nothing Then

            eSection = mobjOutDAD.DOM.createElement("DocumentGroup")
            eSection.setAttribute("name", rpU.SubstrBefore(eGroup.text, ","))
            eSection = CType(mobjOutDAD.DOM.documentElement.appendChild(eSection), MSXML2.IXMLDOMElement)

        End If

        sParentName = rpU.GetChildNdText(eXdsDoc, "name")

        ' Segments whose source points back into this same definition are moved to the end of
        ' their parent, then each parent up to content is moved to the end of its own parent, so
        ' they are converted after the segments they refer to.
        nlAElement = eXdsDoc.selectNodes("content//*[(name()='area' or name()='element') and (starts-with(@source,'foreign:" & sParentName & ":') or starts-with(@source,'initial:" & sParentName & ":'))]")
        For iAElems = 0 To nlAElement.length - 1
            eAElement = CType(nlAElement.item(iAElems), MSXML2.IXMLDOMElement)
            ' appendChild of a node already in place moves it to the end. The loop then climbs one
            ' level per pass, so for content/a/b/c the order of moves is c, b and then a.
            Do While eAElement.nodeName <> "content"
                eAElement = CType(eAElement.parentNode.appendChild(eAElement).parentNode, MSXML2.IXMLDOMElement)
            Loop
        Next

        ' Top-level areas with no foreign or initial source anywhere inside are moved before the
        ' first area that has one, so arrays built from the document's own data exist before any
        ' foreign array needs them.
        eElement = eXdsDoc.selectSingleNode("content/area[.//@source[starts-with(., 'foreign:') or starts-with(., 'initial:')]][1]")
        If Not eElement Is Nothing Then

            nlAElement = eElement.selectNodes("following-sibling::area[not(.//@source[starts-with(., 'foreign:') or starts-with(., 'initial:')])]")
            For Each eSourceElem In nlAElement

                eSourceElem.parentNode.insertBefore(eSourceElem, eElement)

            Next

        End If

        'converting a xds document element to a dad document element

        eGroup = eXdsDoc.selectSingleNode("child::name")
        If eGroup Is Nothing Then

            Err.Raise(vbObjectError + 152, "ParseDocumentDef", rpLang("CblvCrdConvertor", 1, 7, 1, False, "", False))

        End If

        eElement = mobjOutDAD.DOM.selectSingleNode(rDdU.DadDocRef & "[@name='" & eGroup.text & "']")

        ' An existing document, whether kept from an earlier run or built earlier in this run, is
        ' returned unchanged.
        If Not (eElement Is Nothing) Then Return eElement

        eShort = eXdsDoc.selectSingleNode("child::short")

        If eShort Is Nothing Then

            Err.Raise(vbObjectError + 153, "ParseDocumentDef", rpLang("CblvCrdConvertor", 1, 8, 1, False, "", False))

        End If

        eElement = mobjOutDAD.DOM.createElement("document")
        eElement = CType(eSection.appendChild(eElement), MSXML2.IXMLDOMElement)

        eElement.setAttribute("name", eGroup.text)
        eElement.setAttribute("short", eShort.text)
        ' The processing mark stays on while children are converted; ParseDocumentDefs removes all
        ' state marks at the end.
        eElement.setAttribute("state", "processing")
        eElement.setAttribute("app-type", "")
        eElement.setAttribute("app-folder", "")

        ' Adding @updating if necessary
        If rpSettings.ConfigVer.CreationUpdateOnly Then eElement.setAttribute("updating", "")

        ' dad-info text becomes attributes on the document, as described at InsertDadInfo.
        InsertDadInfo(Trim(rpU.GetChildNdText(eXdsDoc, "dad-info")), eElement)

        ' Only these five values are mapped; any other removable text leaves the attribute off.
        ' trash-only sets both removable and trash-only.
        Select Case rpU.GetChildNdText(eXdsDoc, "removable")
            Case "trash-only"
                eElement.setAttribute("removable", "true")
                eElement.setAttribute("trash-only", "true")
            Case "act-check"
                eElement.setAttribute("removable", "actcheck")
            Case "hist-check"
                eElement.setAttribute("removable", "histcheck")
            Case "false"
                eElement.setAttribute("removable", "false")
            Case "true"
                eElement.setAttribute("removable", "true")
        End Select

        sDefaultValue = rpU.GetChildNdText(eXdsDoc, "users-register")
        If sDefaultValue <> "" Then eElement.setAttribute("users-register", sDefaultValue)

        ' The pack for top-level segments is of kind own, with no source document and no inherited
        ' array.
        row.sKind = "own"
        row.sPath = ""
        row.eForDadDoc = Nothing
        row.bNewDocument = False
        row.bSrcIntf = False

        ' Short is read again here; the earlier check already raised if it was missing.
        eShort = eXdsDoc.selectSingleNode("child::short")
        If eShort Is Nothing Then
            Err.Raise(vbObjectError + 153, "ParseDocumentDef", rpLang("CblvCrdConvertor", 1, 9, 1, False, "", False))
        End If

        ' Main array: no element, parent or previous array, so CreateArray gives it key-prev 0,
        ' distance 0 and a pdk key whose xjoin is the document id. The table name is the
        ' document's short.
        eTempArr = CreateArray(Nothing, eElement, Nothing, Nothing, CStr(eShort.nodeTypedValue), True, True, False, False, sDocId, "", "", rpU.ConvertToBoolean(rpU.GetChildNdText(eXdsDoc, "gappy")), "", False, False)

        'setting the users-register attribute
        If sDefaultValue = "true" Then eTempArr.setAttribute("user-reg-main", "true")

        eContent = eXdsDoc.selectSingleNode("child::content")
        If eContent Is Nothing Then

            Err.Raise(vbObjectError + 154, "ParseDocumentDef", "Dokument je prázdný.")

        End If

        ' Child table names are built on "<table>_". If ConflictNameCorection renamed the table,
        ' the appended "_" is part of this prefix too.
        sShort = eTempArr.getAttribute("table") & "_"
        sPath = ""
        ConvertChildren(eContent, eTempArr, sShort, sPath, row)
        ' done is set only when no error was raised; an error leaves processing in place, but the
        ' run stops anyway.
        eElement.setAttribute("state", "done")
        Return eElement

    End Function

    ''' <summary>
    ''' Converts the direct area and element children in document order, so arrays and fields of
    ''' earlier siblings exist when later siblings reference them. Other child elements are ignored.
    ''' </summary>
    Private Sub ConvertChildren(ByRef eParArea As IXMLDOMElement, ByRef eOwnArr As IXMLDOMElement, ByRef sShort As String, ByRef sPath As String, ByRef PrevSP As SourcePack)

        Dim nliChildren As IXMLDOMNodeList
        Dim eElement As IXMLDOMElement

        nliChildren = eParArea.selectNodes("./*")

        For Each eElement In nliChildren

            If eElement.nodeName = "area" Or eElement.nodeName = "element" Then

                ConvertElem(eElement, eOwnArr, sShort, sPath, PrevSP)

            End If

        Next

    End Sub

    ''' <summary>
    ''' Converts one area or element. Own, count and initial sources get arrays and fields in the
    ''' own array tree, while foreign and initial sources also get a foreign array copying the
    ''' source document's structure, and areas recurse into their children. eParOwnArr may be
    ''' reassigned while a source-key is resolved, so the caller's reference is saved first and
    ''' restored at the end.
    ''' </summary>
    Private Sub ConvertElem(ByRef eElem As IXMLDOMElement, ByRef eParOwnArr As IXMLDOMElement, ByVal sShort As String, ByVal sPath As String, ByRef PrevSP As SourcePack)

        Dim sElems As SourcePack
        Dim sRepeat As String = ""
        Dim sName As String
        Dim sDType As String
        Dim eArray As IXMLDOMElement = Nothing
        Dim eForeignArray, eSourceElem, eForeignField, eForSrcArr As IXMLDOMElement
        Dim sMapp As String = ""
        Dim sMapToUser As String = ""
        Dim sDefault As String = ""
        ' eParOwnArr is ByRef and may be replaced by the source-key's array; this copy restores it
        ' at the end.
        Dim eCallerOwnArr As IXMLDOMElement = eParOwnArr

        'If the element has attribute app-type-meta = true then pass
        If CBool(IIf(rpU.GetWordValue(rpU.GetAttribute(eElem, "dad-info"), "app-type-meta", False) = "true", True, False)) Then Exit Sub

        'Creating short (short = table name)
        sShort = sShort & eElem.getAttribute("short")
        ' The field name is the table path below the owning array. With the own array table "ORD",
        ' sShort "ORD_AD_" and short "ST", the table part is "ORD_AD_ST" and the name is "AD_ST".
        sName = Mid(sShort, Len(eParOwnArr.getAttribute("table") & "_") + 1)
        'Creating the path
        sPath = sPath & "/" & eElem.getAttribute("name")

        'returns the source pack
        sElems = GetSourcePack(eElem, PrevSP, sPath)

        'Reading the mapping to user
        'Profile mappings belong to the foreign key, other values to the field
        Select Case rpU.GetAttribute(eElem, "mapp-to-user")
            ' These three values go to the foreign key field as sMapp; any other value is stored
            ' on the data field.
            Case "mail_profile", "oauth_profile", "oauth_scope"
                sMapp = rpU.GetAttribute(eElem, "mapp-to-user")
            Case Else
                sMapToUser = rpU.GetAttribute(eElem, "mapp-to-user")
        End Select

        'parsing the element depending on it's source
        If (sElems.sKind = "own") Or (sElems.sKind = "count") Or (sElems.sKind = "initial") Then

            ' 1. array resolving
            'Reading the repeat attribute
            sRepeat = CStr(eElem.getAttribute("repeat"))

            'Creating -> array
            If sRepeat = "none" Then
                '1.1. repeat="none"
                'Only notes the own array
                eArray = eParOwnArr

            ElseIf sRepeat Like "user*" Or sRepeat = "depend" And sElems.sKind = "initial" Then
                '1.2.
                'Create a new array
                eArray = CreateArray(eElem, eParOwnArr.parentNode, eParOwnArr, eParOwnArr, sShort, True, True,
                                     True, False, "", sPath, "", rpU.ConvertToBoolean(rpU.GetWordValue(rpU.GetAttribute(eElem, "repeat-behaviour"),
                                     "gappy", False)), rpU.GetWordValue(rpU.GetAttribute(eElem, "repeat-behaviour"), "procedure", False),
                                     rpU.ConvertToBoolean(rpU.GetWordValue(rpU.GetAttribute(eElem, "repeat-behaviour"), "meta", False)),
                                     rpU.ConvertToBoolean(rpU.GetWordValue(rpU.GetAttribute(eElem, "repeat-behaviour"), "view", False)))
            Else

                ' Reached for every other repeat value, including depend with own or count
                ' sources, because And binds tighter than Or in the test above.
                mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                Err.Raise(vbObjectError + 151, "ConvertElem", rpLang("CblvCrdConvertor", 1, 10, 1, False, "", False) & sRepeat & rpLang("CblvCrdConvertor", 1, 10, 2, False, "", False) & sElems.sKind & rpLang("CblvCrdConvertor", 1, 10, 3, False, "", False))

            End If

            ' Recorded on the XDS segment so that later source-keys, identity references and
            ' foreign lookups can find this segment's array by id.
            eElem.setAttribute("own-array", eArray.getAttribute("id"))

            Select Case eElem.nodeName

                Case "area"
                    ' 2. Recursion for the subelements

                    If sElems.sKind <> "initial" Then ConvertChildren(eElem, eArray, sShort & "_", sPath, sElems)

                Case "element"
                    ' 2. Field resolving
                    sDType = GetTheDType(eElem)

                    ' xjoin and join are "0": a plain data field whose xds-id links it to its XDS
                    ' element.
                    CreateField(eArray, sName, sPath, eElem.getAttribute("id"), "0", "0", sDType,
                                rpU.GetAttribute(eElem, "initial"), rpU.GetAttribute(eElem, "unique"), rpU.GetAttribute(eElem, "required"),
                                rpU.GetAttribute(eElem, "index"), rpU.GetAttribute(eElem, "autoidentity"), rpU.GetAttribute(eElem, "dad-info"),
                                sMapToUser, rpU.GetAttribute(eElem, "name") = "author", rpU.GetAttribute(eElem, "name") = "initiator",
                                rpU.GetAttribute(eElem, "messenger"), rpU.GetWordValue(rpU.GetAttribute(eElem, "data"), "nullable", False),
                                rpU.GetWordValue(rpU.GetAttribute(eElem, "character"), "erase", False),
                                rpU.GetWordValue(rpU.GetAttribute(eElem, "character"), "erase-value", False), rpU.GetAttribute(eElem, "meta"), False)


                    ' Count sources get a companion flag field, such as "QTY_chng", bool with
                    ' default false; join "0" with a non-zero xjoin means CreateField writes no
                    ' default for it.
                    If sElems.sKind = "count" Then

                        CreateField(eArray, sName & "_chng", sPath, "0", eElem.getAttribute("id"), "0", "bool", "false", "false", "false",
                                    "", "", "", "", False, False, "", "true", "", "", "", False)

                    End If

                    ' File and image types, by their d-type prefix, get a companion "_size" field
                    ' numb(12,0) holding the size.
                    If rpU.StartsWith(sDType, "file") Or rpU.StartsWith(sDType, "imag") Then

                        CreateField(eArray, sName & "_size", sPath, "0", eElem.getAttribute("id"), "0", "numb(12,0)", "null", "false", "false",
                                    "", "", "", "", False, False, "", "true", "", "", "", False)

                    End If

            End Select

        End If

        ' Initial sources pass through both branches: the own-array part above and the foreign
        ' copy here.
        If sElems.sKind = "foreign" Or sElems.sKind = "initial" Then

            ' 3. Field resolving
            ' The source-key is the only place that lets us find the matching field
            eSourceElem = ParseSourceKey(sElems, eElem)

            ' An array already inherited through "-" path steps in GetSourcePack wins, and nothing
            ' is changed here.
            If Not (sElems.eInhForArr Is Nothing) Then
            ElseIf Not (eSourceElem Is Nothing) Then ' trying the direct reference

                ' With a source-key the own array becomes the array of the key's target segment,
                ' so the foreign key is placed next to that segment's data.
                eParOwnArr = GetArray(rpU.GetAttribute(eSourceElem, "own-array"))

                If eParOwnArr Is Nothing Then

                    mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                    Err.Raise(vbObjectError + 161, "ConvertElem", rpLang("CblvCrdConvertor", 1, 11, 1, False, "", False))

                End If

                ' The key target must already have a foreign array, which means it was converted
                ' earlier; otherwise error 162 is raised.
                sElems.eInhForArr = GetArray(rpU.GetAttribute(eSourceElem, "foreign-array"))

                If sElems.eInhForArr Is Nothing Then
                    ' The target cannot be resolved, reporting an error
                    mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                    Err.Raise(vbObjectError + 162, "ConvertElem", rpLang("CblvCrdConvertor", 2, 1, 1, False, "", False))

                End If

                ' Set after the check, so GetForeignArray sees this pack as continuing a known
                ' array.
                sElems.bNewDocument = False

            ElseIf Not sElems.bNewDocument Then

                ' deriving from the previous element
                sElems.eInhForArr = GetArray(rpU.GetAttribute(eElem.parentNode, "foreign-array"))

                If Not (SelectField(sElems.eInhForArr, "tdk") Is Nothing) Then

                    sElems.eInhForArr = GetArray(rpU.GetAttribute(SelectField(sElems.eInhForArr, "tdk"), "join"))

                End If

            Else
                ' a new document has a direct origin
                sElems.eInhForArr = Nothing

            End If

            If sElems.sKind = "foreign" Then

                'Creating of the own array for the foreign element
                sRepeat = rpU.GetAttribute(eElem, "repeat")

                ' For foreign sources the repeat value decides where the foreign key goes: in the
                ' own array for none and depend, or in a new repeating array for user*.
                If sRepeat = "none" Then

                    'repeat="none"
                    eArray = eParOwnArr
                    eElem.setAttribute("own-array", eArray.getAttribute("id"))

                ElseIf sRepeat = "depend" Then

                    'repeat="depend"
                    eArray = eParOwnArr
                    'indicates the depend array
                    eElem.setAttribute("own-array", "depend")

                ElseIf sRepeat Like "user*" Then

                    'repeat="user ..."
                    eArray = CreateArray(eElem, eParOwnArr.parentNode, eParOwnArr, eParOwnArr, sShort, True, True, True, False, "", sPath, "", False, "", False, False)
                    eElem.setAttribute("own-array", eArray.getAttribute("id"))

                Else

                    mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                    Err.Raise(vbObjectError + 163, "ConvertElem", rpLang("CblvCrdConvertor", 2, 2, 1, False, "", False) & sRepeat & rpLang("CblvCrdConvertor", 2, 2, 2, False, "", False) & sElems.sKind & rpLang("CblvCrdConvertor", 2, 2, 3, False, "", False))

                End If

            End If

            ' 4. access to the superior document
            eSourceElem = FindXDSFromSP(CStr(sElems.eForDadDoc.getAttribute("name")), sElems.sPath)

            If eSourceElem Is Nothing Then

                mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                mstrErrDescr = rpLang("CblvCrdConvertor", 2, 3, 1, False, "", False) & vbCrLf & rpLang("CblvCrdConvertor", 2, 3, 2, False, "", False) & sElems.sPath & rpLang("CblvCrdConvertor", 2, 3, 3, False, "", False) & sElems.eForDadDoc.getAttribute("name")
                Err.Raise(vbObjectError + 162, "ConvertElem", rpLang("CblvCrdConvertor", 2, 4, 1, False, "", False))

            End If

            If Not eSourceElem.getAttributeNode("foreign-array") Is Nothing Then

                ' A source segment that is itself initial keeps its data in its own array, so that
                ' array is taken; other foreign sources use their foreign copy, and plain segments
                ' their own array.
                If rpU.SubstrBefore(rpU.GetAttribute(eSourceElem, "source"), ":") = "initial" Then
                    eForSrcArr = GetArray(CStr(eSourceElem.getAttribute("own-array")))
                Else
                    eForSrcArr = GetArray(CStr(eSourceElem.getAttribute("foreign-array")))
                End If

            Else

                eForSrcArr = GetArray(rpU.GetAttribute(eSourceElem, "own-array"))

            End If

            ' The source segment has not been converted yet (for example, a later segment in its
            ' document), so its array id is unknown and error 162 is raised.
            If eForSrcArr Is Nothing Then

                mstrErrDescr = rpLang("CblvCrdConvertor", 2, 3, 1, False, "", False) & vbCrLf & rpLang("CblvCrdConvertor", 2, 3, 2, False, "", False) & sElems.sPath & rpLang("CblvCrdConvertor", 2, 3, 3, False, "", False) & sElems.eForDadDoc.getAttribute("name")
                Err.Raise(vbObjectError + 162, "ConvertElem", rpLang("CblvCrdConvertor", 2, 5, 1, False, "", False) & sPath &
                          rpLang("CblvCrdConvertor", 2, 5, 2, False, "", False) & rXdU.GetOwnerDefName(eElem, "") &
                          rpLang("CblvCrdConvertor", 2, 5, 3, False, "", False) & rXdU.GetOwnerDefName(eElem, "") &
                          rpLang("CblvCrdConvertor", 2, 5, 4, False, "", False) & rXdU.GetOwnerDefName(eSourceElem, "") &
                          rpLang("CblvCrdConvertor", 2, 5, 5, False, "", False))

            End If

            mstrErrDescr = ""
            ' Creates or reuses the foreign array mirroring the source array; a key field is
            ' created unless repeat is depend.
            eForeignArray = GetForeignArray(eElem, eArray, sElems, eForSrcArr, sRepeat <> "depend", sMapp)
            eElem.setAttribute("foreign-array", eForeignArray.getAttribute("id"))

            Select Case eElem.nodeName

                Case "area"

                    ' Children get this segment's pack, so an empty source document or "-" steps
                    ' in them continue from this source.
                    ConvertChildren(eElem, eArray, sShort & "_", sPath, sElems)

                Case "element"
                    ' 5. Resolving the foreign field
                    eForeignField = GetField(CStr(eSourceElem.getAttribute("id")))
                    sDType = GetTheDType(eForeignField)

                    ' A source field without a default is passed "null", which CreateField treats
                    ' as no default.
                    If IsDBNull(eForeignField.getAttribute("default")) Then
                        sDefault = "null"
                    Else
                        sDefault = CStr(eForeignField.getAttribute("default"))
                    End If

                    ' Type, default, unique and required come from the source field; index,
                    ' identity, dad-info and the remaining flags come from this segment.
                    CreateField(eForeignArray, CStr(eForeignField.getAttribute("name")), sPath, CStr(eElem.getAttribute("id")), "0", "0", sDType, sDefault,
                                rpU.GetAttribute(eForeignField, "unique"), rpU.GetAttribute(eForeignField, "required"),
                                rpU.GetAttribute(eElem, "index"), rpU.GetAttribute(eElem, "autoidentity"), rpU.GetAttribute(eElem, "dad-info"),
                                sMapToUser, False, False, rpU.GetAttribute(eElem, "messenger"),
                                rpU.GetWordValue(rpU.GetAttribute(eElem, "data"), "nullable", False),
                                rpU.GetWordValue(rpU.GetAttribute(eElem, "character"), "erase", False),
                                rpU.GetWordValue(rpU.GetAttribute(eElem, "character"), "erase-value", False),
                                rpU.GetAttribute(eElem, "meta"), False)

            End Select

        End If

        eParOwnArr = eCallerOwnArr

    End Sub

    ''' <summary>
    ''' Splits a source attribute "kind:document:path" and resolves it against the previous pack.
    ''' Own sources must have empty document and path, count sources an empty document, and initial
    ''' and foreign sources a known document. Leading "-" path steps are copied from the previous
    ''' path and make the pack inherit an ancestor's foreign array.
    ''' </summary>
    Private Function GetSourcePack(ByRef eElem As MSXML2.IXMLDOMElement, ByRef PrevSP As SourcePack, ByRef sPath As String) As SourcePack

        Dim ePrevArray As MSXML2.IXMLDOMElement
        Dim eTempElm As MSXML2.IXMLDOMElement
        Dim sSource As String
        Dim strParentOwnArray As String
        Dim asClass, asPrevClass, i As Object

        GetSourcePack = Nothing

        sSource = rpU.GetAttribute(eElem, "source")

        ' Fewer than two colons raises 151; a Nothing result is never returned because Err.Raise
        ' leaves the function.
        If Not sSource Like "*:*:*" Then

            mstrPath = rXdU.GetSegmentWayInXDS(eElem)
            Err.Raise(vbObjectError + 151, "GetSourcePack", rpLang("CblvCrdConvertor", 2, 6, 1, False, "", False))

        Else

            asClass = Split(sSource, ":")

            GetSourcePack.sKind = CStr(asClass(0))
            strParentOwnArray = CStr(asClass(1))
            GetSourcePack.sPath = CStr(asClass(2))

            Select Case GetSourcePack.sKind
                Case "own"
                    'The own source has neither the source document nor the path
                    If strParentOwnArray <> "" Or GetSourcePack.sPath <> "" Then

                        mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                        Err.Raise(vbObjectError + 152, "GetSourcePack", rpLang("CblvCrdConvertor", 2, 7, 1, False, "", False))

                    End If

                Case "count"

                    If strParentOwnArray <> "" Then

                        mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                        Err.Raise(vbObjectError + 153, "GetSourcePack", rpLang("CblvCrdConvertor", 2, 8, 1, False, "", False))

                    End If

                Case "initial", "foreign"

                    ' An empty document part continues the previous source's document, which must
                    ' exist, so a first-level segment without a document raises 154.
                    If strParentOwnArray = "" Then

                        'Empty source document: taking the previous one
                        If PrevSP.eForDadDoc Is Nothing Then

                            mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                            Err.Raise(vbObjectError + 154, "GetSourcePack", rpLang("CblvCrdConvertor", 2, 9, 1, False, "", False))

                        End If

                        GetSourcePack.bNewDocument = False

                        GetSourcePack.eForDadDoc = PrevSP.eForDadDoc

                    Else
                        'The source contains its own source document.
                        'it certainly leads to another document

                        GetSourcePack.bNewDocument = True
                        ' Naming the same document as the previous pack reuses its element; either
                        ' way bNewDocument stays True.
                        If (Not (PrevSP.eForDadDoc Is Nothing)) AndAlso (strParentOwnArray = PrevSP.eForDadDoc.getAttribute("name")) Then

                            GetSourcePack.eForDadDoc = PrevSP.eForDadDoc

                        Else

                            ' A referenced document not built yet is parsed now, so
                            ' ParseDocumentDef can recurse through this method. A name missing
                            ' from the XDS raises 155.
                            GetSourcePack.eForDadDoc = CType(mobjOutDAD.DOM.selectSingleNode("//document[@name ='" & strParentOwnArray & "']"), IXMLDOMElement)

                            If GetSourcePack.eForDadDoc Is Nothing Then

                                ePrevArray = CType(mobjInXDS.DOM.selectSingleNode("//DocumentDef[name ='" & strParentOwnArray & "']"), IXMLDOMElement)

                                If (ePrevArray) Is Nothing Then

                                    mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                                    Err.Raise(vbObjectError + 155, "GetSourcePack", rpLang("CblvCrdConvertor", 2, 10, 1, False, "", False))
                                End If

                                GetSourcePack.eForDadDoc = ParseDocumentDef(ePrevArray)

                            End If

                        End If

                    End If

                    'Steps "-" of the source path are taken from the previous path
                    asClass = Split(Mid(GetSourcePack.sPath, 2), "/")
                    ' Example: previous path "/a/b/c" and path "/-/-/d" become "/a/b/d". There may
                    ' be more "-" steps than previous steps only at the cost of error 157.
                    asPrevClass = Split(Mid(PrevSP.sPath, 2), "/")

                    GetSourcePack.sPath = ""

                    i = 0
                    Do Until i > UBound(asClass) OrElse asClass(i) <> "-"

                        If i > UBound(asPrevClass) Then

                            mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                            Err.Raise(vbObjectError + 157, "GetSourcePack", rpLang("CblvCrdConvertor", 2, 11, 1, False, "", False))

                        End If

                        asClass(i) = asPrevClass(i)

                        i = i + 1

                    Loop

                    GetSourcePack.sPath = "/" & Join(asClass, "/")

                    ' With two "-" steps, i is 2, and the nearest ancestor whose own source path
                    ' does not have "-" as its second step supplies the inherited foreign array.
                    ' Reaching content raises 158.
                    If i > 0 Then

                        eTempElm = eElem
                        Do
                            eTempElm = CType(eTempElm.parentNode, IXMLDOMElement)

                            If eTempElm.nodeName = "content" Then

                                mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                                Err.Raise(vbObjectError + 158, "GetSourcePack", rpLang("CblvCrdConvertor", 3, 1, 1, False, "", False))

                            End If

                            sSource = rpU.GetAttribute(eTempElm, "source")
                            asClass = Split(sSource, ":")
                            sSource = Mid(CStr(asClass(2)), 2)
                            asClass = Split(sSource, "/")

                        Loop Until asClass(i - 1) <> "-"

                        GetSourcePack.eInhForArr = GetArray(rpU.GetAttribute(eTempElm, "foreign-array"))

                        ' Inherited steps only make sense within one source document, so "-" steps
                        ' together with an explicit document raise 160.
                        If GetSourcePack.bNewDocument Then
                            mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                            Err.Raise(vbObjectError + 160, "GetSourcePack", rpLang("CblvCrdConvertor", 3, 2, 1, False, "", False))

                        End If

                    Else

                        GetSourcePack.eInhForArr = Nothing

                    End If

                Case Else

                    mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                    Err.Raise(vbObjectError + 161, "GetSourcePack", rpLang("CblvCrdConvertor", 3, 3, 1, False, "", False))

            End Select

            ' A non-empty redirect-ref marks the source as an interface, which GetForeignArray
            ' uses for itf-doc-code and the itb_ field.
            GetSourcePack.bSrcIntf = False
            If rpU.GetAttribute(eElem, "redirect-ref") <> "" Then GetSourcePack.bSrcIntf = True

        End If

    End Function

    ' Find appropriate element in input DOM
    Private Function FindXDSFromSP(ByRef sXdsDoc As String, ByRef sPath As String) As MSXML2.IXMLDOMElement

        Dim sSearchString As String

        'The path steps are turned into name conditions
        sSearchString = "/content/*[@name='" & Replace(Mid(sPath, 2), "/", "']/*[@name='") & "']"

        FindXDSFromSP = CType(mobjInXDS.DOM.selectSingleNode("//DocumentDef[name='" & sXdsDoc & "']" & sSearchString), MSXML2.IXMLDOMElement)

    End Function

    ''' <summary>
    ''' Resolves a segment's source-key to the XDS segment it points at, or returns Nothing when
    ''' there is none. Only allowed when the segment names its own source document; otherwise 151 is
    ''' raised.
    ''' </summary>
    Private Function ParseSourceKey(ByRef SP As SourcePack, ByRef eElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement

        Dim sSourceKey As String
        Dim eRefElem As MSXML2.IXMLDOMElement

        sSourceKey = rpU.GetAttribute(eElem, "source-key")
        If sSourceKey = "" Then Return Nothing

        If Not SP.bNewDocument Then

            mstrPath = rXdU.GetSegmentWayInXDS(eElem)
            Err.Raise(vbObjectError + 151, "ParseSourceKey", rpLang("CblvCrdConvertor", 3, 4, 1, False, "", False))

        End If

        ' A leading "/" starts from the content of the segment's own definition; otherwise
        ' resolution starts at the segment itself.
        If Left(sSourceKey, 1) = "/" Then

            eRefElem = CType(mobjInXDS.DOM.selectSingleNode("//DocumentDef[name='" & GetXdsDocName(eElem) & "']/content"), MSXML2.IXMLDOMElement)
            sSourceKey = Mid(sSourceKey, 2)

        Else

            eRefElem = eElem

            ' Each leading "../" climbs one parent, so "../../x" starts two levels up; climbing
            ' past the root raises 152.
            Do While Mid(sSourceKey, 1, 3) = "../"
                ' Shortening by "../"
                eRefElem = CType(eRefElem.parentNode, MSXML2.IXMLDOMElement)
                If eRefElem Is Nothing Then

                    mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                    Err.Raise(vbObjectError + 152, "ParseSourceKey", rpLang("CblvCrdConvertor", 3, 5, 1, False, "", False))

                End If

                sSourceKey = Mid(sSourceKey, 4)

            Loop

        End If

        ' Each pass selects the child whose name is the next step of the key; the loop ends when
        ' sSourceKey is empty, and a missing step raises 153.
        Do Until sSourceKey = ""

            eRefElem = CType(eRefElem.selectSingleNode("*[@name = '" & rDdU.ReadUntil(sSourceKey, "/") & "']"), MSXML2.IXMLDOMElement)
            If eRefElem Is Nothing Then

                mstrPath = rXdU.GetSegmentWayInXDS(eElem)
                Err.Raise(vbObjectError + 153, "ParseSourceKey", rpLang("CblvCrdConvertor", 3, 6, 1, False, "", False))

            End If

        Loop

        Return eRefElem

    End Function

    ''' <summary>
    ''' Returns the foreign array that mirrors eForSrcArr under eOwnArr's document, reusing an
    ''' inherited array of the same table or creating a chain of new arrays. Parents are built
    ''' recursively from the source array upward, each with its key, and the key pointing at the new
    ''' array is optionally created in the own array.
    ''' </summary>
    Private Function GetForeignArray(ByRef eElem As IXMLDOMElement, ByRef eOwnArr As IXMLDOMElement, ByRef SP As SourcePack, ByRef eForSrcArr As IXMLDOMElement, ByRef bCreateKey As Boolean, Optional ByVal sMpKyToUsr As String = "") As IXMLDOMElement

        Dim eNewArr, eParentArr, ePrevArr As IXMLDOMElement
        Dim eForArr1 As IXMLDOMElement = Nothing
        Dim bCondition1, bNoTak As Boolean
        Dim sItfField, sItfCode As String
        Dim bNotInitial As Boolean
        Dim sKeyName As String
        Dim iKeyNo As Integer

        ' Firstly the inherited foreign array is followed back to the table of the source array.
        ' If it leads to the same table, the inherited array is used, otherwise a new one is created.

        If SP.eInhForArr Is Nothing Then
            ' Without an inherited array a new foreign array is always needed.
            bCondition1 = True
        Else
            eForArr1 = SP.eInhForArr

            ' Walks back from the inherited array, following a tak field's join or else key-prev,
            ' until it reaches an array with the source array's table or one with key-prev 0.
            While eForSrcArr.getAttribute("table") <> eForArr1.getAttribute("table") And eForArr1.getAttribute("key-prev") <> "0"

                If Not SelectField(eForArr1, "tak") Is Nothing Then
                    eForArr1 = GetArray(rpU.GetAttribute(SelectField(eForArr1, "tak"), "join"))
                ElseIf eForArr1.getAttribute("key-prev") <> "0" Then
                    eForArr1 = GetArray(CStr(eForArr1.getAttribute("key-prev")))
                End If

            End While
            ' Only a table match lets the inherited array be reused; reaching the root with a
            ' different table means a new array is needed.
            bCondition1 = (eForSrcArr.getAttribute("table") <> eForArr1.getAttribute("table"))

        End If

        If bCondition1 Then

            ' Resolving the parent of the new foreign array
            If Not SelectField(eForSrcArr, "tak") Is Nothing Then
                ' The parent of the new array is the mirror of the source array's own parent,
                ' built recursively with its key; with a tak, that mirror's key-prev becomes the
                ' previous array, with key-prev the mirror itself.
                eParentArr = GetForeignArray(eElem, eOwnArr, SP, GetArray(rpU.GetAttribute(SelectField(eForSrcArr, "tak"), "join")), True, "")
                ePrevArr = GetArray(rpU.GetAttribute(eParentArr, "key-prev"))
            ElseIf rpU.GetAttribute(eForSrcArr, "key-prev") <> "0" Then
                eParentArr = GetForeignArray(eElem, eOwnArr, SP, GetArray(CStr(eForSrcArr.getAttribute("key-prev"))), True, "")
                ePrevArr = eParentArr
            Else
                eParentArr = Nothing
                ePrevArr = Nothing
            End If

            ' Source arrays without tak are the top arrays of their chain; their copies become
            ' foreign-main arrays and are keyed with fdk, deeper ones with fsk.
            bNoTak = SelectField(eForSrcArr, "tak") Is Nothing

            ' A source array without join-key is keyed from the own array. One with join-key was
            ' itself reached through a key, and that key name is looked up on the previous array
            ' instead.
            If eForSrcArr.getAttributeNode("join-key") Is Nothing Then

                bNotInitial = SP.sKind <> "initial"
                sItfCode = "itb_" & eElem.getAttribute("id")
                ' The copy keeps the source table name, is selectable only when the source is not
                ' initial, and gets itf-doc-code "itb_<segment id>" only for initial interface
                ' sources.
                eNewArr = CreateArray(eElem, eOwnArr.parentNode, eParentArr, eOwnArr, CStr(eForSrcArr.getAttribute("table")), False, bNotInitial, False, bNoTak,
                                      "", "", CStr(IIf(Not bNotInitial And SP.bSrcIntf, sItfCode, "")), False, "", False, False)

                If bCreateKey Then

                    If bNoTak Then
                        sKeyName = "fdk"
                        ' fdk numbering starts at dad-info's foreign-key-no when it lies in 1..99,
                        ' otherwise at 1. With fdk1 and fdk2 already present and start 1, the loop
                        ' settles on fdk3.
                        iKeyNo = rpU.ConvStrToInt(rpU.GetWordValue(rpU.GetAttribute(eElem, "dad-info"), "foreign-key-no", False))
                        If iKeyNo < 1 Or iKeyNo > 99 Then iKeyNo = 1
                    Else
                        sKeyName = "fsk"
                        iKeyNo = 1
                    End If

                    ' Finding the first free key name
                    Do While Not SelectField(eOwnArr, sKeyName & CStr(iKeyNo)) Is Nothing
                        iKeyNo = iKeyNo + 1
                    Loop

                    sKeyName = sKeyName & CStr(iKeyNo)
                    ' The key field joins the new array by id, keeps the segment id in xjoin, and
                    ' records the new array's join-key, so later lookups can find this mirror
                    ' again.
                    CreateField(eOwnArr, sKeyName, rXdU.GetSegmentReferenceInDocument(eElem), "0", CStr(eNewArr.getAttribute("id")), CStr(eElem.getAttribute("id")),
                                "num-key", "null", "false", "false", "", "", "", sMpKyToUsr, False, False, "", "true", "", "", "",
                                rpU.ConvAttrToBln(eElem, "lex-key"))
                    eNewArr.setAttribute("join-key", sKeyName)

                    ' Interface sources also get a varc(150) field named itb_<id>. For an area its
                    ' x-source is the area reference plus that name; for an element the last step
                    ' is replaced, so "/addr/city" with id 42 gives "/addr/itb_42".
                    If bNoTak And SP.bSrcIntf Then

                        sItfField = rXdU.GetSegmentReferenceInDocument(eElem)
                        If eElem.nodeName = "area" Then sItfField = sItfField & "/" & sItfCode
                        If eElem.nodeName = "element" Then sItfField = rpU.RemoveLastStep(sItfField, "/") & "/" & sItfCode
                        CreateField(eOwnArr, sItfCode, sItfField, "0", "0", "0", "varc(150)", "", "false", "false", "", "", "", "",
                                    False, False, "", "true", "", "", "", rpU.ConvAttrToBln(eElem, "lex-key"))

                    End If

                End If

            Else

                sKeyName = CStr(eForSrcArr.getAttribute("join-key"))
                ' An existing key of that name on the previous array means the mirror already
                ' exists and its join target is returned.
                If SelectField(ePrevArr, sKeyName) Is Nothing Then

                    eNewArr = CreateArray(eElem, eOwnArr.parentNode, eParentArr, ePrevArr, CStr(eForSrcArr.getAttribute("table")), False, SP.sKind <> "initial", False, bNoTak,
                                          "", "", "", False, "", False, False)

                    If bCreateKey Then
                        CreateField(ePrevArr, sKeyName, "", "0", CStr(eNewArr.getAttribute("id")), CStr(eElem.getAttribute("id")), "num-key", "null", "false", "false",
                                    "", "", "", sMpKyToUsr, False, False, "", "true", "", "", "", rpU.ConvAttrToBln(eElem, "lex-key"))
                        eNewArr.setAttribute("join-key", sKeyName)
                    End If

                Else

                    eNewArr = GetArray(CStr(SelectField(ePrevArr, sKeyName).getAttribute("join")))

                End If

            End If

        Else

            ' The inherited array, after walking back to the matching table, is reused as is.
            eNewArr = eForArr1

        End If

        Return eNewArr

    End Function

    ''' <summary>
    ''' Creates an array element with a fresh id, the position attributes, the flag attributes and
    ''' its key fields, and appends it to eDoc. sTable is ByRef, so a keyword clash also appends "_"
    ''' to the caller's variable.
    ''' </summary>
    Private Function CreateArray(ByRef eElem As IXMLDOMElement, ByRef eDoc As IXMLDOMElement, ByRef eParent As IXMLDOMElement, ByRef ePrev As IXMLDOMElement,
                                 ByRef sTable As String, ByRef Basic As Boolean, ByRef Sel As Boolean, ByRef KeyOwner As Boolean, ByRef ForMain As Boolean,
                                 Optional ByRef sDcID As String = "", Optional ByRef strXSource As String = "", Optional ByRef ItfDocCode As String = "",
                                 Optional ByRef blnGappy As Boolean = False, Optional ByRef strProcedure As String = "", Optional ByRef blnMeta As Boolean = False,
                                 Optional ByRef blnVeiw As Boolean = False) As IXMLDOMElement

        Dim eTdkJoin, eFirstKey, eArray As IXMLDOMElement
        Dim sXdsId As String
        Dim sSourceDoc As String

        ' Names longer than the configured maximum raise 152 before any id is used.
        If Len(sTable) > rpSettings.AppSettings.CreatingDADMaxDbNameLen Then

            mstrPath = rXdU.GetSegmentWayInXDS(eElem)
            Err.Raise(vbObjectError + 152, "CreateArray", rpLang("CblvCrdConvertor", 3, 7, 1, False, "", False) & sTable & ".")

        End If

        If Len(sTable) > mintMaxTabNmLen Then mintMaxTabNmLen = CShort(Len(sTable))
        If IsNothing(sDcID) Then sDcID = "0"
        If sDcID = "" Then sDcID = "0"

        mlngArrayCounter = mlngArrayCounter + 1
        eArray = mobjOutDAD.DOM.createElement("array")
        ' Done after the length check, so a name at the limit can exceed it by the appended "_".
        ConflictNameCorection(sTable)
        eArray.setAttribute("id", mlngArrayCounter)
        eArray.setAttribute("table", sTable)

        ' Without a previous array this is a chain root; otherwise key-prev links to it and
        ' SetArrPrevAndDist works out previous and distance.
        If ePrev Is Nothing Then
            eArray.setAttribute("key-prev", "0")
            eArray.setAttribute("distance", "0")
            eArray.setAttribute("previous", "0")
        Else
            eArray.setAttribute("key-prev", ePrev.getAttribute("id"))
            SetArrPrevAndDist(sTable, Basic, ForMain, eArray, ePrev, eDoc)
        End If

        eArray.setAttribute("basic", CStr(Basic))
        eArray.setAttribute("select", CStr(Sel))
        eArray.setAttribute("key-owner", CStr(KeyOwner))
        eArray.setAttribute("foreign-main", CStr(ForMain))
        If strProcedure <> "" Then eArray.setAttribute("procedure", strProcedure)
        If blnMeta Then eArray.setAttribute("meta", "True")
        ' Written after meta, so when both flags are set the value is "view".
        If blnVeiw Then eArray.setAttribute("meta", "view")
        If ItfDocCode <> "" Then eArray.setAttribute("itf-doc-code", ItfDocCode)

        ' Foreign-main arrays record the document part of the element's source, e.g. "ORD" from
        ' "foreign:ORD:/addr".
        If ForMain Then
            sSourceDoc = rpU.SubstrBetween(rpU.GetAttribute(eElem, "source"), ":")
            If sSourceDoc <> "" Then eArray.setAttribute("source-doc", sSourceDoc)
        End If

        If eElem Is Nothing Then
            sXdsId = "0"
        Else
            sXdsId = CStr(eElem.getAttribute("id"))
        End If

        ' And binds tighter than Or: roots and non-basic foreign-main copies get one primary key
        ' pdk. Other arrays get psk plus tdk joined to the top array (the parent's tdk target, or
        ' the parent when it has none) and tak joined to the direct parent.
        If eParent Is Nothing Or Not Basic And ForMain Then

            ' For the document's main array there is no element, so pdk's xjoin carries the
            ' document id instead.
            If sXdsId = "0" Then sXdsId = sDcID
            eFirstKey = CreateField(eArray, "pdk", "", "0", "0", sXdsId, "num-key", "null", "true", "true", "", "", "", "", False, False, "", "", "", "", "", False)

        Else

            If SelectField(eParent, "tdk") Is Nothing Then
                eTdkJoin = eParent
            Else
                eTdkJoin = GetArray(CStr(SelectField(eParent, "tdk").getAttribute("join")))
            End If

            eFirstKey = CreateField(eArray, "psk", strXSource, "0", "0", sXdsId, "num-key", "null", "true", "true", "", "", "", "", False, False, "", "", "", "", "", False)
            CreateField(eArray, "tdk", "", "0", CStr(eTdkJoin.getAttribute("id")), sXdsId, "num-key", "null", "false", "true", "", "", "", "", False, False, "", "", "", "", "", False)
            CreateField(eArray, "tak", "", "0", CStr(eParent.getAttribute("id")), sXdsId, "num-key", "null", "false", "true", "", "", "", "", False, False, "", "", "", "", "", False)

        End If

        ' The gappy flag is stored on the first key only, either pdk or psk.
        If Not eFirstKey Is Nothing Then eFirstKey.setAttribute("gappy", IIf(blnGappy, "true", "false"))

        If Not eElem Is Nothing Then
            ' lex-key is inherited from any area or element ancestor, or from the element itself.
            If Not eElem.selectSingleNode("ancestor-or-self::*[(name()='element' or name()='area') and @lex-key[.='true']]") Is Nothing Then eArray.setAttribute("lex-key", "true")
        End If

        Return CType(eDoc.appendChild(eArray), IXMLDOMElement)

    End Function

    ''' <summary>
    ''' Sets previous and distance on a new array that has a previous array: one step further from
    ''' the given previous array for basic or foreign-main arrays, otherwise one step further from
    ''' the nearest array whose table name is a prefix. Raises 152 when none is found; the return
    ''' value is always empty.
    ''' </summary>
    Private Function SetArrPrevAndDist(ByVal strTable As String, ByRef blnBasic As Boolean, ByRef blnForMain As Boolean, ByRef objNewArrElm As IXMLDOMElement,
                                       ByRef objPrevElm As IXMLDOMElement, ByRef objDocElm As IXMLDOMElement) As String

        Dim nliArrays As IXMLDOMNodeList
        Dim eArr As IXMLDOMElement
        Dim sTable As String
        Dim sPrevious As String = ""
        Dim sDistance As String = ""

        SetArrPrevAndDist = ""

        If blnBasic Or blnForMain Then

            sPrevious = CStr(objPrevElm.getAttribute("id"))
            ' Distance counts steps from the chain root, so a previous array at distance 1 gives
            ' 2.
            sDistance = CStr(CShort(objPrevElm.getAttribute("distance")) + 1)

        Else

            ' CreateArray has already raised the counter, so counter minus one is the array
            ' created just before this one, looked up in the same document. For new table
            ' "ORD_IT_X" after "ORD_IT", that array is taken.
            eArr = objDocElm.selectSingleNode("array[@id='" & CStr(mlngArrayCounter - 1) & "']")

            If strTable Like eArr.getAttribute("table") & "_*" Then

                sPrevious = CStr(mlngArrayCounter - 1)
                sDistance = CStr(CShort(eArr.getAttribute("distance")) + 1)

            Else

                ' Otherwise candidates are non-basic arrays in the document whose table shares the
                ' first name part and is shorter; the last one in document order whose table is a
                ' prefix of the new name wins.
                nliArrays = objDocElm.selectNodes("array[starts-with(concat(@table,'_'),concat('" & rpU.SubstrBefore(strTable, "_") &
                                                  "','_')) and string-length(@table) < " & CStr(Len(strTable)) & " and @basic='False']")

                For Each eArr In nliArrays

                    sTable = CStr(eArr.getAttribute("table"))
                    If Left(strTable, Len(sTable)) = sTable Then
                        sPrevious = CStr(eArr.getAttribute("id"))
                        sDistance = CStr(CShort(eArr.getAttribute("distance")) + 1)
                    End If

                Next

            End If

        End If

        If sDistance = "" Or sPrevious = "" Then

            Err.Raise(vbObjectError + 152, "SetArrPrevAndDist", rpLang("CblvCrdConvertor", 3, 8, 1, False, "", False) & objDocElm.getAttribute("name") & rpLang("CblvCrdConvertor", 3, 8, 2, False, "", False) & strTable & ".")

        End If

        objNewArrElm.setAttribute("previous", sPrevious)
        objNewArrElm.setAttribute("distance", sDistance)

    End Function

    ''' <summary>
    ''' Builds a field element with its flags, default, identity rules and x-source, appends it to
    ''' eArr, and returns it. sName is ByRef, so padding and keyword renaming reach the caller's
    ''' variable.
    ''' </summary>
    Private Function CreateField(ByRef eArr As IXMLDOMElement, ByRef sName As String, ByRef Path As String, ByRef XDS As String, ByRef Join_Renamed As String,
                                 ByRef XJoin As String, ByRef DType As String, ByRef sInit As String, ByRef sUnique As String, ByRef sReq As String,
                                 ByRef sIdx As String, ByRef sIdent As String, ByRef sDadInfo As String, ByRef sMappToUser As String,
                                 ByRef bAuthorRef As Boolean, ByRef bInittrRef As Boolean, ByRef sMsgr As String, ByRef sNullable As String,
                                 ByRef sErase As String, ByRef sEraseVal As String, ByRef sMeta As String, ByVal blnLexKey As Boolean) As IXMLDOMElement

        Dim eField As IXMLDOMElement
        Dim bUuid As Boolean = False
        Dim sMetaName As String
        Dim sAvoidJoin As String

        ' Names shorter than three characters are padded with underscores: "ab" becomes "ab_", and
        ' an empty name becomes "___".
        If Len(sName) < 3 Then sName = Left(sName & "___", 3)

        If Len(sName) > rpSettings.AppSettings.CreatingDADMaxDbNameLen Then
            Err.Raise(vbObjectError + 152, "CreateField", rpLang("CblvCrdConvertor", 3, 9, 1, False, "", False) & sName)
        End If

        If Len(sName) > mintMaxFldNmLen Then mintMaxFldNmLen = CShort(Len(sName))

        ' messenger text holds send and avoid-join words; both default to "false" when missing.
        If sMsgr = "" Then
            sMsgr = "false"
            sAvoidJoin = "false"
        Else
            sAvoidJoin = rpU.GetWordValue(sMsgr, "avoid-join", False)
            sMsgr = rpU.GetWordValue(sMsgr, "send", False)
            If sAvoidJoin = "" Then sAvoidJoin = "false"
            If sMsgr = "" Then sMsgr = "false"
        End If

        If sUnique = "" Then sUnique = "false"
        If sReq = "" Then sReq = "false"
        If sIdx = "" Then sIdx = "false"

        ConflictNameCorection(sName)

        eField = mobjOutDAD.DOM.createElement("field")
        eField.setAttribute("name", sName)
        eField.setAttribute("xds-id", XDS)
        eField.setAttribute("join", Join_Renamed)
        eField.setAttribute("xjoin", XJoin)
        eField.setAttribute("d-type", DType)

        ' No default is written for null or system in any case, for fields with join 0 and a
        ' non-zero xjoin (such as the _chng and _size companions), or for numeric types with an
        ' empty initial value.
        If LCase(sInit) <> "null" And LCase(sInit) <> "system" Then
            If Not (Join_Renamed = "0" And XJoin <> "0") Then
                If Not (rpU.StartsWith(DType, "num") And sInit = "") Then eField.setAttribute("default", sInit)
            End If
        End If

        eField.setAttribute("unique", sUnique)
        ' required values "mark" and "source" are stored as false; other values pass through.
        eField.setAttribute("required", IIf(sReq = "mark" Or sReq = "source", "false", sReq))
        If sErase <> "" Then eField.setAttribute("erase", sErase)
        If sEraseVal <> "" Then eField.setAttribute("erase-value", sEraseVal)

        If sMeta <> "" Then
            eField.setAttribute("meta", sMeta)
            ' Meta fields take the last step of their path as name, so "/head/created" gives
            ' "created"; an existing field of that name raises 173.
            sMetaName = rpU.SubstrAfterLast(Path, "/")
            If sMetaName <> "" Then
                If Not eArr.selectSingleNode("field[@name='" & sMetaName & "']") Is Nothing Then
                    Err.Raise(vbObjectError + 173, "CreateField", rpLang("CblvCrdConvertor", 4, 1, 1, False, "", False) & sMetaName & ".")
                End If
                eField.setAttribute("name", sMetaName)
            End If
        End If

        eField.setAttribute("mapp-to", "")
        InsertDadInfo(sDadInfo, eField)
        If sMappToUser <> "" Then eField.setAttribute("mapp-to-user", sMappToUser)

        ' Identity is only set in basic arrays, where basic was written as CStr(True).
        If sIdent <> "" And eArr.getAttribute("basic") = "True" Then

            If rpU.GetWordValue(sIdent, "pattern", False) <> "" Then
                ' Three forms: pattern gives "[P],IDENTITY(1,1)", uuid-method gives "uuid(m)", and
                ' otherwise "1,1," with a trailing comma that leaves room for a condition.
                eField.setAttribute("identity", "[" & rpU.GetWordValue(sIdent, "pattern", False) & "],IDENTITY(" & rpU.GetWordValue(sIdent, "start-at", False) & "," & rpU.GetWordValue(sIdent, "step-size", False) & ")")
                bUuid = False
            ElseIf rpU.GetWordValue(sIdent, "uuid-method", False) <> "" Then
                eField.setAttribute("identity", "uuid(" & rpU.GetWordValue(sIdent, "uuid-method", False) & ")")
                bUuid = True
            Else
                eField.setAttribute("identity", rpU.GetWordValue(sIdent, "start-at", False) & "," & rpU.GetWordValue(sIdent, "step-size", False) & ",")
                bUuid = False
            End If

            Select Case rpU.GetWordValue(sIdent, "on-change", False)
                Case "false"
                    eField.setAttribute("on-change", "false")
                Case "true"
                    eField.setAttribute("on-change", "true")
            End Select

            ' continuous is the inverse of gappy; when neither is given, the gappy word is copied,
            ' except for uuid identities.
            Select Case rpU.GetWordValue(sIdent, "continuous", False)
                Case "true"
                    eField.setAttribute("gappy", "false")
                Case "false"
                    eField.setAttribute("gappy", "true")
                Case Else
                    If Not bUuid Then eField.setAttribute("gappy", rpU.GetWordValue(sIdent, "gappy", False))
            End Select

            ' These temporary attributes keep references that can only be resolved after all
            ' arrays exist; SetIdentityCondsAndPatterns consumes and removes them.
            If rpU.GetWordValue(sIdent, "condition-ref", False) <> "" Then
                eField.setAttribute("x-ident-cond-ref", rpU.GetWordValue(sIdent, "condition-ref", False))
                eField.setAttribute("x-ident-cond-val", rpU.GetWordValue(sIdent, "condition-value", False))
            End If

            If rpU.GetWordValue(sIdent, "pattern-refs", False) <> "" Then
                eField.setAttribute("x-ident-pattern-refs", rpU.GetWordValue(sIdent, "pattern-refs", False))
                eField.setAttribute("x-ident-pattern-nulls", rpU.GetWordValue(sIdent, "pattern-nulls", False))
                If rpU.ConvertToLngLng(rpU.GetWordValue(sIdent, "pattern-id-placement", False)) > 0 Then
                    eField.setAttribute("x-ident-pattern-id-placement", rpU.GetWordValue(sIdent, "pattern-id-placement", False))
                End If
            End If

        End If

        If sMsgr = "true" Then
            eField.setAttribute("messenger", sMsgr)
            eField.setAttribute("messenger-avoid-join", sAvoidJoin)
        End If

        If sIdx <> "" Then eField.setAttribute("index", sIdx)

        ' An unspecified nullable makes date, time and dttm fields nullable; "true" or "yes" makes
        ' any type nullable, and every other value leaves the attribute off.
        Select Case sNullable
            Case ""
                Select Case DType
                    Case "date", "time", "dttm"
                        eField.setAttribute("nullable", "true")
                End Select
            Case "true", "yes"
                eField.setAttribute("nullable", "true")
        End Select

        If Path <> "" Then
            eField.setAttribute("x-source", Path)
            If Len(Path) > mintMaxXSrcLen Then mintMaxXSrcLen = CShort(Len(Path))
        End If

        If bAuthorRef Then eField.setAttribute("author-ref", "true")
        If bInittrRef Then eField.setAttribute("inittr-ref", "true")
        If blnLexKey Then eField.setAttribute("lex-key", "true")

        Return CType(eArr.appendChild(eField), IXMLDOMElement)

    End Function

    ''' <summary>
    ''' Appends one "_" when the name is an SQL keyword and returns True; the name is changed
    ''' through the ByRef argument.
    ''' </summary>
    Public Function ConflictNameCorection(ByRef strName As String) As Boolean

        If Not mobjSqlKeyWords.SelectSingleNode("/*/kw[.='" & strName & "']") Is Nothing Then
            strName = strName & "_"
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Numbers key fields for ordering: each field in a basic array whose join lies strictly
    ''' between 0 and 999999, so it points at an array, gets the next number across all documents,
    ''' starting at 1. Same-named fields in non-basic arrays of the same table share that number.
    ''' </summary>
    Private Sub SetKeyOrders()

        Dim nliKeys, nliFields As IXMLDOMNodeList
        Dim eKey, eField As IXMLDOMElement
        Dim iOrder As Integer

        frmMain.WizardAddDoneItem(rpLang("CblvCrdConvertor", 3, 10, 1, False, "", False))

        nliKeys = mobjOutDAD.SelectNodes(rDdU.DadDocRef & "/array[@basic='True']/field[@join > 0 and @join < 999999]")

        For Each eKey In nliKeys

            iOrder = iOrder + 1
            eKey.setAttribute("key-order", CStr(iOrder))

            nliFields = mobjOutDAD.SelectNodes(rDdU.DadDocRef & "/array[@table='" & rpU.GetAttribute(eKey.parentNode, "table") & "' and @basic='False']/field[@name='" + eKey.getAttribute("name") + "']")

            For Each eField In nliFields
                eField.setAttribute("key-order", CStr(iOrder))
            Next

        Next

        frmMain.WizardChangeLastItem(rpLang("CblvCrdConvertor", 3, 11, 1, False, "", False))

    End Sub

    ''' <summary>
    ''' Parses dad-info text such as "a: x; b: y" into attributes a="x" and b="y". Items without a
    ''' name, or whose name is not a valid QName, are skipped, and a repeated name keeps the last
    ''' value.
    ''' </summary>
    Private Sub InsertDadInfo(ByRef strDadInfo As String, ByRef objDadElm As IXMLDOMElement)

        If strDadInfo = "" Then Exit Sub

        Dim sItems() As String = Split(strDadInfo, ";")
        Dim sName As String
        Dim i As Short

        For i = 0 To UBound(sItems)

            sName = Trim(rpU.SubstrBefore(sItems(i), ":"))
            If sName <> "" And rpU.IsItValidQName(sName, False, False, True) Then
                objDadElm.setAttribute(sName, Trim(rpU.SubstrAfter(sItems(i), ":")))
            End If

        Next

    End Sub

    ''' <summary>
    ''' Climbs from the element to its DocumentDef ancestor and returns the first name element found
    ''' inside it.
    ''' </summary>
    Private Function GetXdsDocName(ByRef eElem As IXMLDOMElement) As String

        Dim eParent As IXMLDOMElement = CType(eElem.parentNode, IXMLDOMElement)

        Do While eParent.nodeName <> "DocumentDef"
            eParent = CType(eParent.parentNode, IXMLDOMElement)
        Loop

        Return CStr(eParent.getElementsByTagName("name").item(0).nodeTypedValue)

    End Function

    ''' <summary>
    ''' Looks up an array anywhere in the DAD by id; an empty or unknown id gives Nothing.
    ''' </summary>
    Private Function GetArray(ByRef sID As String) As IXMLDOMElement

        Return CType(mobjOutDAD.DOM.selectSingleNode("//array[@id = '" & sID & "']"), IXMLDOMElement)

    End Function

    ''' <summary>
    ''' Finds the field created for an XDS segment id, searching only arrays marked select='True'.
    ''' </summary>
    Private Function GetField(ByRef sID As String) As IXMLDOMElement

        Return CType(mobjOutDAD.DOM.selectSingleNode("//array[@select='True']/field[@xds-id = '" & sID & "']"), IXMLDOMElement)

    End Function

    ''' <summary>
    ''' Looks up an XDS area or element by its id attribute.
    ''' </summary>
    Private Function GetSegment(ByRef sID As String) As IXMLDOMElement

        Return CType(mobjInXDS.DOM.selectSingleNode("//(area | element)[@id = '" & sID & "']"), IXMLDOMElement)

    End Function

    ''' <summary>
    ''' Returns the foreign array recorded on the element's parent segment.
    ''' </summary>
    Private Function GetParentForeignArray(ByRef eElem As IXMLDOMElement) As IXMLDOMElement

        Dim eParent As IXMLDOMElement = CType(eElem.parentNode, IXMLDOMElement)

        Return GetArray(CStr(eParent.getAttribute("foreign-array")))

    End Function

    ''' <summary>
    ''' Normalises the XDS type: "nkey" becomes "num-key", and "date" becomes "datetime" when the
    ''' data attribute has type date-time.
    ''' </summary>
    Private Function GetTheDType(ByRef eElem As IXMLDOMElement) As String

        Dim sDType As String = CStr(eElem.getAttribute("d-type"))

        If sDType = "nkey" Then sDType = "num-key"

        If sDType = "date" Then
            If rpU.GetWordValue(rpU.GetAttribute(eElem, "data"), "type", False) = "date-time" Then sDType = "datetime"
        End If

        Return sDType

    End Function

    ''' <summary>
    ''' Exposes the input XDS, including the own-array and foreign-array ids written during
    ''' conversion.
    ''' </summary>
    Public ReadOnly Property InputXdsDom() As MSXML2.DOMDocument60
        Get
            Return mobjInXDS.DOM
        End Get
    End Property

    ''' <summary>
    ''' True when this run rebuilt or had to build documents, as decided in PrepareOutDad.
    ''' </summary>
    Public ReadOnly Property AnyChangesInVersionDAD() As Boolean
        Get
            Return mblnAnyDbType
        End Get
    End Property

    ''' <summary>
    ''' Finds a direct child field of the array by name, such as "tdk", "tak" or a key name.
    ''' </summary>
    Private Function SelectField(ByRef eArr As IXMLDOMElement, ByRef sName As String) As IXMLDOMElement

        Return CType(eArr.selectSingleNode("field[@name = '" & sName & "']"), IXMLDOMElement)

    End Function

    ''' <summary>
    ''' Returns the foreign array recorded on the element's parent segment, the same lookup as
    ''' GetParentForeignArray.
    ''' </summary>
    Private Function GetParentArray(ByRef eElem As IXMLDOMElement) As IXMLDOMElement

        Dim eParent As IXMLDOMElement = CType(eElem.parentNode, IXMLDOMElement)

        Return GetArray(CStr(eParent.getAttribute("foreign-array")))

    End Function

End Class
