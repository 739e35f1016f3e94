' Wraps one MSXML DOM document and keeps, next to it, the folder and file name that a type keyword
' resolves to. Load, SetContent, Save, CopyTo and some of the SetAsNew paths first pass the
' keyword to SetDestinByType. That method sets mstrFolder, mstrAlterFolder and mstrFileName, which
' the I/O then reads. Reads and writes try the primary folder first and fall back to the alternate
' folder. Failures are recorded in mobjError and returned as False instead of being thrown. Option
' Compare Text makes every keyword comparison here, including the Select Case branches,
' case-insensitive.
Option Compare Text
Imports sellaVan.CReplicUtilities
Class CdatXDS
    ''' <summary>
    ''' Receives one protocol line for each failed CopyTo, written to the development copy-error
    ''' file.
    ''' </summary>
    Private mobjCopyErrProt As New CDatTxtProtocol

    Private mobjDOM As New MSXML2.DOMDocument60
    ''' <summary>
    ''' Exposed as BranchCleared; every load, new document or DOM replacement resets it to False.
    ''' </summary>
    Private mblnBrCleared As Boolean = False
    Private mstrRoleSubFolder As String
    ''' <summary>
    ''' Fallback folder tried when the primary folder fails or is empty. SetDestinByType clears it
    ''' on each call, so it only applies to the most recent keyword.
    ''' </summary>
    Private mstrAlterFolder As String
    ''' <summary>
    ''' Holds the last failure, read through RpError; methods report problems here and return False.
    ''' </summary>
    Private mobjError As New CError
    'This will use always the normal folder root, but for temporary documents which 
    'type variable listed in configvar.xml
    'will be swapped to root file altsystemfolder 
    Private mstrFileName As String
    ''' <summary>
    ''' True when the destination was resolved from the last-but-one configuration.
    ''' </summary>
    Private mblnLboFile As Boolean
    Private mblnLoaded As Boolean
    Private mstrFolder As String
    Private mstrType As String

    Public Function Load(Optional ByRef strType As String = "",
        Optional ByVal blnLastButOne As Boolean = False) As Boolean
        Dim blnAlterFold As Boolean = False
        Dim blnSuccess As Boolean = False
        ' Only a Nothing keyword becomes "merge" here. An empty string passes through, and
        ' SetDestinByType then keeps the previous folder and file name.
        If IsNothing(strType) Then
            strType = "merge"
            If strType = "" Then strType = "merge"
        End If
        ' Accepts "completed" as an alias so it maps to the "complete" folder and file.
        If strType = "completed" Then strType = "complete"
        SetDestinByType(strType, blnLastButOne)

        Try
            blnSuccess = mobjDOM.load(mstrFolder & "\" & mstrFileName)
        Catch ex As Exception
            blnSuccess = False
        End Try
        ' The error text below uses the parse error of the last attempt, and it names the
        ' alternate folder when that was the one tried.
        If Not blnSuccess And Not mstrAlterFolder = "" Then
            blnAlterFold = True
            Try
                blnSuccess = mobjDOM.load(mstrAlterFolder & "\" & mstrFileName)
            Catch ex As Exception
                blnSuccess = False
            End Try
        End If
        If Not blnSuccess Then
            mobjError.AdoptContent(bdGenerateError001(rpLang("CdatXDS", 1, 1, 1) &
            IIf(blnLastButOne, rpLang("CdatXDS", 1, 1, 2), "") &
            rpLang("CdatXDS", 1, 1, 3) & strType & ") '" &
            IIf(blnAlterFold, mstrAlterFolder, mstrFolder) & "\" &
            mstrFileName & "'. " & mobjDOM.parseError.reason & rpLang("CdatXDS", 1, 1, 4) & mobjDOM.parseError.line &
            rpLang("CdatXDS", 1, 1, 5) & mobjDOM.parseError.linepos & ")" & vbNewLine & mobjDOM.parseError.srcText))
            mblnLoaded = False
        Else
            ' Runs the upgrade check on the loaded root before the document is marked usable.
            rpU.CheckOnlyForUpgrade(Me.DocumentElement)
            mblnBrCleared = False
            mblnLoaded = True
            Load = True
            'Document loaded. Initialize XPath
            mobjDOM.setProperty("SelectionLanguage", "XPath")
        End If
    End Function
    ''' <summary>
    ''' Starts an empty document with the fixed set of empty section elements. With no type, folder
    ''' and file name are blanked explicitly, because SetDestinByType("") would keep the old values.
    ''' </summary>
    Public Sub SetAsNew(Optional ByRef strType As String = "")
        ' Synchronous loading
        mobjDOM.async = False

        'Set initial node to "XDS"
        mobjDOM.loadXML("<?xml version='1.0' encoding='utf-8'?><XDS><Group_Definitions/>" &
        "<Element_Templates/><Area_Templates/><Document_Templates/><Final_Definitions/>" &
        "<Interface_Definitions/></XDS>")
        If strType = "" Then
            'Used for output object
            mstrFileName = ""
            mstrFolder = ""
        Else
            SetDestinByType(strType)
        End If
        mobjDOM.setProperty("SelectionLanguage", "XPath")

        mblnBrCleared = False
        mblnLoaded = True
    End Sub
    Public Function SaveOrigSeparFile(ByVal strFileCode As String) As Boolean
        Dim strFolder As String = rpSettings.ConfigVer.FoldersDevelopment & "\" & rpSettings.System_Renamed.SfInput
        SaveOrigSeparFile = False
        If Not Me.Loaded Then Exit Function
        Dim lngOrder As Long
        If strFileCode = "m" Then
            lngOrder = 0
        Else
            lngOrder = rpU.ConvStrToLngLng(strFileCode) + 1
        End If

        ' These attributes are written into the in-memory document as well as the saved copy, so
        ' the copy records where it came from.
        Me.DocumentElement.setAttribute("source-file-name", Me.FileName)
        Me.DocumentElement.setAttribute("source-folder-ref", Me.Folder)

        rpU.MakeFolderWay(strFolder)
        Try
            Me.DOM.save(strFolder & "\" & rpU.GetNulls(
            3 - Len(CStr(lngOrder))) & CStr(lngOrder) & "-" &
            Me.FileName)
        Catch ex As Exception
            mobjError.AdoptContent(bdGenerateError001(rpLang("CdatXDS", 1, 6, 1) & ex.ToString))
            Exit Function
        End Try
        ' True is returned only when the document was loaded and the save did not throw. A failure
        ' is recorded in RpError.
        SaveOrigSeparFile = True
    End Function
    ''' <summary>
    ''' Adopts the caller's DOM object by reference, so later edits through either side are visible
    ''' to both. Loaded follows whether objDom is Nothing, while the function itself returns True.
    ''' Unlike Load, an empty type defaults to "merge".
    ''' </summary>
    Public Function SetContent(ByRef objDom As MSXML2.DOMDocument60, _
    Optional ByRef strType As String = "", _
    Optional ByRef blnLasButOne As Boolean = False) As Boolean
        If IsNothing(strType) Then strType = ""
        If strType = "" Then strType = "merge"
        SetDestinByType(strType, blnLasButOne)
        mobjDOM = objDom
        mblnLoaded = Not objDom Is Nothing
        SetContent = True
    End Function
    ''' <summary>
    ''' Builds a new document from a deep clone of the given element, leaving the source document
    ''' untouched. Folder and file name are blanked, so a later Save needs a type keyword.
    ''' </summary>
    Public Sub SetAsNewWith(ByRef objOtherDocElem As MSXML2.IXMLDOMElement)
        mobjDOM = New MSXML2.DOMDocument60
        'Add processing instruction
        mobjDOM.appendChild(mobjDOM.createProcessingInstruction("xml", "version='1.0' encoding='utf-8'"))

        mobjDOM.appendChild(objOtherDocElem.cloneNode(True))
        mstrFileName = ""
        mstrFolder = ""

        mobjDOM.setProperty("SelectionLanguage", "XPath")

        mblnBrCleared = False
        mblnLoaded = True
    End Sub

    ''' <summary>
    ''' Loads from an explicit path instead of a keyword. RemoveFileName's result gives the folder
    ''' in index 0 and the file in index 1. A later Save with no type resolves through case "",
    ''' which leaves these values in place, so the file is written back to the same path.
    ''' </summary>
    Public Function LoadSpec(ByRef strFolderAndFile As String) As Boolean
        If Not mobjDOM.load(strFolderAndFile) Then
            mobjError.AdoptContent(bdGenerateError001(rpLang("CdatXDS", 1, 2, 1) &
            strFolderAndFile & "'. " & mobjDOM.parseError.reason & rpLang("CdatXDS", 1, 2, 2) & mobjDOM.parseError.line &
            rpLang("CdatXDS", 1, 2, 3) & mobjDOM.parseError.linepos & ")" & vbNewLine & mobjDOM.parseError.srcText))
            mblnLoaded = False
        Else
            mblnBrCleared = False
            mblnLoaded = True
            mstrType = "special"
            Dim vArr() As String = rpU.RemoveFileName(strFolderAndFile)
            mstrFolder = vArr(0)
            mstrFileName = vArr(1)
            'Document loaded. Initialize XPath
            mobjDOM.setProperty("SelectionLanguage", "XPath")
            LoadSpec = True
        End If
    End Function
    Public Function Save(Optional ByRef strType As String = "") As Boolean
        Dim mstrMessa As String = ""
        Save = False
        ' A document without a root element cannot be saved; the error uses the type keyword for
        ' context.
        If mobjDOM.documentElement Is Nothing Then
            mobjError.AdoptContent(bdGenerateError006(rpLang("RpTransfer", 1, 4, 1) & strType))
        Else
            If IsNothing(strType) Then strType = ""
            SetDestinByType(strType)
            ' Header attributes are stamped on every save, just before writing.
            rpU.SetReplicHeadAtts(mobjDOM)
            ' SaveDOM signals success with an empty message. When the primary folder resolved to
            ' empty (for example "history" with FoldersAppSyst unset), the save goes straight to
            ' the alternate folder.
            If mstrFolder = "" And Not mstrAlterFolder = "" Then
                If rpU.MakeFolderWay(mstrAlterFolder) Then
                    mstrFolder = mstrAlterFolder
                    mstrMessa = rpU.SaveDOM(mobjDOM, mstrAlterFolder & "\" & mstrFileName)
                Else
                    mstrMessa = "Unexisting folder."
                End If
            Else
                If rpU.MakeFolderWay(mstrFolder) Then
                    mstrMessa = rpU.SaveDOM(mobjDOM, mstrFolder & "\" & mstrFileName)
                    ' Primary save failed, so the alternate folder is tried. mstrFolder is
                    ' switched first so that Folder and the error text report where the write was
                    ' attempted.
                    If Not mstrMessa = "" Then
                        If Not mstrAlterFolder = "" Then
                            If rpU.MakeFolderWay(mstrAlterFolder) Then
                                mstrFolder = mstrAlterFolder
                                mstrMessa = rpU.SaveDOM(mobjDOM, mstrFolder & "\" & mstrFileName)
                            Else
                                mstrMessa = "Unexisting folder."
                            End If
                        End If
                    End If
                Else
                    mstrMessa = "Unexisting folder."
                End If
            End If
            If Not mstrMessa = "" Then
                mobjError.AdoptContent(bdGenerateError006(rpLang("CdatXDS", 1, 3, 1) & rpLang("CdatXDS", 1, 3, 3) &
                 strType & ") '" &
                mstrFolder & "\" & mstrFileName & "'. " & vbNewLine & mstrMessa))
            Else
                Save = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Resolves a type keyword in two passes: the first picks the folders, the second the file
    ''' name. blnLastButOne switches the source configuration to ConfigVerLbo and also selects the
    ''' Lbo alternate paths.
    ''' </summary>
    Private Sub SetDestinByType(ByRef strType As String,
    Optional ByVal blnLastButOne As Boolean = False,
    Optional ByVal strName As String = "", Optional ByVal intNumber As Long = 0)
        Dim mobjDefFoldersAndFiles As CdatConfigVer
        If blnLastButOne Then
            'This solution is not good as code would interpret ConfigVerLbo as the actual
            'configuration and would report it as so. But works for now. The best is changing
            'the way in which object configvers handle configvar versions.
            mobjDefFoldersAndFiles = rpSettings.ConfigVerLbo
        Else
            mobjDefFoldersAndFiles = rpSettings.ConfigVer
        End If

        mstrType = strType
        ' Role subfolder and alternate folder are reset on every call, so values from an earlier
        ' keyword never carry over.
        mstrRoleSubFolder = ""
        mstrAlterFolder = ""
        mblnLboFile = blnLastButOne

        Select Case strType
            ' An empty keyword leaves mstrFolder untouched, and the second pass exits before
            ' changing mstrFileName.
            Case ""
            Case "system"
                mstrFolder = mobjDefFoldersAndFiles.FoldersSystem & "\" & rpSettings.System_Renamed.SfTemps
                mstrAlterFolder = rpSettings.AppSettings.BasicReplicFoldersSystem & "\" & rpSettings.System_Renamed.SfTemps
            Case "merge", "complete", "to-update", "wash", "ver-hist"
                mstrFolder = mobjDefFoldersAndFiles.Folder

                mstrAlterFolder =
                       IIf(blnLastButOne, rpSettings.AppSettings.VersionsDevelopmentRefLbo,
                       rpSettings.AppSettings.VersionsDevelopmentRef)
            Case "input-back"
                mstrFolder = mobjDefFoldersAndFiles.Folder & "\" & rpSettings.System_Renamed.SfInput
                mstrAlterFolder =
                        IIf(blnLastButOne, rpSettings.AppSettings.VersionsDevelopmentRefLbo,
                        rpSettings.AppSettings.VersionsDevelopmentRef) &
                        "\" & rpSettings.System_Renamed.SfInput
            Case "history"
                ' With no application-system folder configured, the primary folder is empty, so
                ' Save writes directly to the alternate folder.
                If mobjDefFoldersAndFiles.FoldersAppSyst <> "" Then
                    mstrFolder = mobjDefFoldersAndFiles.FoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppData
                Else
                    mstrFolder = ""
                End If
                mstrAlterFolder = rpSettings.AppSettings.BasicReplicFoldersAppSyst &
                            "\" & rpSettings.System_Renamed.SfAppData
            Case "cloned", "cloned-merge"
                If mobjDefFoldersAndFiles.FoldersAppSyst <> "" Then
                    mstrFolder = mobjDefFoldersAndFiles.FoldersAppSyst & "\" &
                    rpSettings.System_Renamed.SfAppData & "\" & rpSettings.System_Renamed.SfCloned
                Else
                    mstrFolder = ""
                End If
                mstrAlterFolder = rpSettings.AppSettings.BasicReplicFoldersAppSyst &
                            "\" & rpSettings.System_Renamed.SfAppData & "\" & rpSettings.System_Renamed.SfCloned

            ' Any other keyword names an output role. An 8-character keyword such as "ABCDEFGH" is
            ' used whole as the subfolder, and a longer one is cut at the hyphen by SubstrBefore.
            ' Last-but-one roles live under the versions AppData tree, and current ones under the
            ' roles folder.
            Case Else 'output roles standing for subfolder

                'This is a supplied subfolder.
                If Len(strType) = 8 Then
                    mstrRoleSubFolder = strType
                Else
                    mstrRoleSubFolder = rpU.SubstrBefore(strType, "-")
                End If

                If blnLastButOne Then
                    mstrFolder = rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & mobjDefFoldersAndFiles.FoldersVersionSubFolder _
                    & "\" & rpSettings.System_Renamed.SfAppData & "\" & mstrRoleSubFolder
                Else
                    mstrFolder = mobjDefFoldersAndFiles.FoldersVersion & "\" _
                    & rpSettings.System_Renamed.SfRoles & "\" & mstrRoleSubFolder
                End If
        End Select

        Select Case strType
            Case ""
                Exit Sub
            Case "system"
                mstrFileName = rpSettings.System_Renamed.FlSystemTempsSystemXds
            Case "merge", "cloned-merge"
                mstrFileName = rpSettings.System_Renamed.FlDevlMergeXDS
            Case "complete"
                mstrFileName = rpSettings.System_Renamed.FlDevlXDS
            Case "to-update"
                mstrFileName = rpSettings.System_Renamed.FlDevlToUpdateXDS
            Case "input-back"
                ' Every call in this class passes only the type and the flag, so intNumber is 0
                ' and strName is empty. Len("0") is 1, so GetNulls gets 2 and the name ends "0-".
                mstrFileName = rpU.GetNulls(
                            3 - Len(CStr(intNumber))) & CStr(intNumber) & "-" & strName
            Case "wash"
                mstrFileName = rpSettings.System_Renamed.FlDevlWashXDS
            Case "ver-hist"
                mstrFileName = rpSettings.System_Renamed.FlDevlHistXDS
            Case "history", "cloned"
                mstrFileName = rpSettings.System_Renamed.FlSystemHistoryXDS
            Case Else
                If Len(strType) = 8 Then
                    mstrFileName = rpSettings.System_Renamed.FlOutputRolesXDS
                Else
                    'This is not possible. Just control to avoid not desired bug.
                    mstrFileName = rpSettings.System_Renamed.FlSystemHistoryXDS
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Copies the resolved file, under the same name, into strSrvFolder and creates that folder
    ''' when MyDir finds nothing. It returns True only after a successful copy. A False from
    ''' CopyFile raises no error but falls through to Err_Handler, so the protocol line and
    ''' mobjError are filled in either case.
    ''' </summary>
    Public Function CopyTo(ByRef strSrvFolder As String, ByRef strType As String, _
    Optional ByRef strRoleF As String = "", _
    Optional ByRef blnDontChangeInfo As Boolean = False, Optional ByVal blnFromLastButOne As Boolean = False) As Boolean
        Dim mstrDestFolder As String
        Dim mstrBase As String
        On Error GoTo Err_Handler
        SetDestinByType(strType, blnFromLastButOne)

        ' Unless suppressed, the wizard's last status line is updated with the file being copied.
        If Not blnDontChangeInfo Then frmMain.WizardChangeLastItem(rpLang("CdatXDS", 1, 4, 1) & mstrFileName)

        mstrDestFolder = strSrvFolder
        If rpU.MyDir(mstrDestFolder, vbDirectory) = "" Then
            rpU.MakeFolderWay(mstrDestFolder)
            'No need for a "folder created" log for CopyDadFile.

        End If
        If Not rpU.CopyFile(mstrFolder & "\" & mstrFileName, mstrDestFolder & "\" & mstrFileName) Then
            'Error is reported by function FileCopy in message variable mstrLastError and in mlngError
        Else
            On Error GoTo 0
            CopyTo = True
            Exit Function
        End If

Err_Handler:
        mstrBase = Err.Description

        ' The protocol file always lives under the current configuration folder, even for
        ' last-but-one copies.
        mobjCopyErrProt.AddLine("|copy-from|" & mstrFolder & "\" & mstrFileName & "|to|" & mstrDestFolder & "\" &
         mstrFileName, True, rpSettings.ConfigVer.Folder & "\" & rpSettings.System_Renamed.FlDevlCopyErrProt)
        With mobjError
            .ClassName = "CdatXDS"
            .Description = rpLang("CdatXDS", 1, 5, 1) & IIf(blnFromLastButOne, rpLang("CdatXDS", 1, 5, 2), "") & " '" & mstrFolder & "\" & mstrFileName _
            & rpLang("CdatXDS", 1, 5, 3) & strSrvFolder & "'." & vbNewLine & mstrBase

            ' Number 2 marks a copy failure in mobjError; SelectNodes uses 10.
            .Number = 2
            .ProcedureName = "CopyTo"
        End With
        Err.Clear()
        On Error GoTo 0
    End Function

    Public ReadOnly Property Folder() As String
        Get
            Folder = mstrFolder
        End Get
    End Property
    Public ReadOnly Property FileName() As String
        Get
            FileName = mstrFileName
        End Get
    End Property
    Public ReadOnly Property DocumentElement() As MSXML2.IXMLDOMElement
        Get
            DocumentElement = mobjDOM.documentElement
        End Get
    End Property
    Public ReadOnly Property BranchCleared() As Boolean
        Get
            BranchCleared = mblnBrCleared
        End Get
    End Property
    Public ReadOnly Property Loaded() As Boolean
        Get
            Loaded = mblnLoaded
        End Get
    End Property
    Public ReadOnly Property LboFile() As Boolean
        Get
            LboFile = mblnLboFile
        End Get
    End Property

    ''' <summary>
    ''' Assigning a document marks the instance loaded, without checking the value or changing
    ''' folder and file name.
    ''' </summary>
    Public Property DOM() As MSXML2.DOMDocument60
        Get
            DOM = mobjDOM
        End Get
        Set(value As MSXML2.DOMDocument60)
            mblnBrCleared = False
            mblnLoaded = True
            mobjDOM = value
        End Set
    End Property
    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property
    Public Function SelectSingleNode(ByRef strQuery As String) As MSXML2.IXMLDOMNode
        ' An empty query returns Nothing without calling MSXML. Invalid XPath is not caught here,
        ' so MSXML's exception reaches the caller.
        If strQuery = "" Then Exit Function

        SelectSingleNode = mobjDOM.selectSingleNode(strQuery)
    End Function
    ''' <summary>
    ''' Unlike SelectSingleNode, an XPath failure is caught and recorded as error 10, and the result
    ''' is Nothing.
    ''' </summary>
    Public Function SelectNodes(ByRef strQuery As String) As MSXML2.IXMLDOMNodeList
        If strQuery = "" Then Exit Function

        ' Asignamos el valor por defecto de la función.
        SelectNodes = Nothing

        Try
            ' Obtenemos el resultado.
            SelectNodes = mobjDOM.selectNodes(strQuery)
        Catch ex As Exception
            SelectNodes = Nothing
            With mobjError
                .Number = 10
                .Description = ex.Message
            End With
        End Try
    End Function
    Public Function CreateElement(ByRef strName As String) As MSXML2.IXMLDOMElement
        CreateElement = mobjDOM.createElement(strName)
    End Function
    ''' <summary>
    ''' Appends to the document node itself, so it is for adding the root element; a DOM document
    ''' accepts only one element child.
    ''' </summary>
    Public Function AppendChild(ByRef objNewRootElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        AppendChild = mobjDOM.appendChild(objNewRootElem)
    End Function
    ''' <summary>
    ''' Only clears the flag; the DOM content and the resolved paths remain.
    ''' </summary>
    Public Sub SetUnloaded()
        mblnLoaded = False
    End Sub
End Class
