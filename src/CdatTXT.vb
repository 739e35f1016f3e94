' Holds one plain-text document in memory and moves it between locations chosen by a type keyword.
' SetDestinByType turns a type plus role, name and spec arguments into a folder, a file name, an
' optional template name and an optional fallback folder. SetAsNew, Load, CopyTo and Save each
' call it first and then work from those fields. Content is filled from a template or a file,
' edited in memory, and written by Save to a local folder, an HTTP endpoint or an FTP path.
' Failures fill the shared error object exposed by RpError instead of raising, and Option Compare
' Text makes every string comparison here case-insensitive.
Option Compare Text

Friend Class CdatTXT

    ''' <summary>
    ''' CopyTo appends one line to this protocol for each failed copy.
    ''' </summary>
    Private mobjCopyErrProt As New CDatTxtProtocol

    Private mstrContent As String
    Private mstrFolder As String
    ''' <summary>
    ''' Fallback folder, set only by the "mask" type; Load and Save retry there and leave mstrFolder
    ''' pointing at it.
    ''' </summary>
    Private mstrAlterFld As String
    Private mstrFileName As String
    ''' <summary>
    ''' Template name; when non-empty, SetAsNew fills the content from the temps folder.
    ''' </summary>
    Private mstrTempFileNm As String

    ''' <summary>
    ''' True after a load with blnLastButOne; Save then re-resolves the paths against the current
    ''' ConfigVer, which also resets this flag to False.
    ''' </summary>
    Private mblnLboFile As Boolean
    Private mblnLoaded As Boolean

    'especifico de DeployToDevel
    Private mstrDestin As String

    ''' <summary>
    ''' Type, role and name are stored only when the type is recognised, so Save can rebuild the
    ''' destination later.
    ''' </summary>
    Private mstrType As String
    Private mstrRole As String
    Private mstrName As String

    Private mobjError As New CError


    ''' <summary>
    ''' The ByRef arguments are only read here. For an unknown type the folder, fallback and
    ''' template are cleared, but mstrFileName and the stored type, role and name keep their values
    ''' from the previous call. Example: "form" with no target, FoldersVersion "C:\v", SfRoles
    ''' "roles", role "adm" and name "d1" gives the folder "C:\v\roles\adm\d1".
    ''' </summary>
    Private Sub SetDestinByType(ByRef strType As String, ByRef strRoleF As String, ByRef strDcName As String, ByRef strSpecNm As String, ByRef strTarget As String, Optional ByVal blnLastButOne As Boolean = False)

        Dim objConfigVer As CdatConfigVer

        If blnLastButOne Then
            objConfigVer = rpSettings.ConfigVerLbo
        Else
            objConfigVer = rpSettings.ConfigVer
        End If

        ' Set before the Select, so even an unrecognised type updates the flag.
        mblnLboFile = blnLastButOne
        mstrAlterFld = ""  'si tiene una alternativa, aqui se insertara
        mstrTempFileNm = ""
        mstrFolder = ""

        With rpSettings

            Select Case strType

                Case "devl-db-tabs"
                    mstrFolder = objConfigVer.FoldersDevelopment
                    'usamos la propiedad de "system"
                    mstrFileName = .System_Renamed.FlDevlDbTabsCsv

                Case "form"
                    mstrFolder = IIf(strTarget <> "", strTarget, objConfigVer.FoldersVersion & "\" & .System_Renamed.SfRoles) & "\" & strRoleF & "\" & strDcName
                    ' Every "[gno]" in the configured file name is replaced with strSpecNm,
                    ' ignoring case.
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocForm, "[gno]", strSpecNm, 1, -1, vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsNewForm

                Case "whole-form"
                    mstrFolder = IIf(strTarget <> "", strTarget, objConfigVer.FoldersVersion & "\" & .System_Renamed.SfRoles) & "\" & strRoleF & "\" & strDcName
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesDocForm, "[gno]", strSpecNm, 1, -1, vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsNewFormWhed

                ' Unlike "form", this type has no per-name subfolder below the role folder.
                Case "new-select"
                    mstrFolder = IIf(strTarget <> "", strTarget, objConfigVer.FoldersVersion & "\" & .System_Renamed.SfRoles) & "\" & strRoleF
                    mstrFileName = Replace(.System_Renamed.FlOutputRolesSelectNewDoc, "[gno]", strSpecNm, 1, -1, vbTextCompare)
                    mstrTempFileNm = .System_Renamed.FlSystemTempsSelectNewDoc

                Case "insts-cfg"
                    ' Taken from the application settings, so blnLastButOne makes no difference
                    ' for this type.
                    mstrFolder = rpSettings.AppSettings.BasicServerFoldersProgram
                    mstrFileName = "instances.cfg"
                    mstrTempFileNm = ""

                Case "mask"
                    mstrFolder = objConfigVer.FoldersAppSyst & "\" & .System_Renamed.SfAppData
                    mstrFileName = strSpecNm & "." & .System_Renamed.FlSystemMaskSuffix

                    mstrAlterFld = objConfigVer.FoldersSystem

                ' Exits before the type, role and name are stored.
                Case Else
                    'not set
                    Exit Sub
            End Select

        End With

        mstrType = strType
        mstrRole = strRoleF
        mstrName = strDcName

    End Sub

    ''' <summary>
    ''' Paths are resolved without a target. Types with no template (e.g. "mask" or "insts-cfg")
    ''' return True and keep whatever content was already held. An empty template records error 1
    ''' and returns False.
    ''' </summary>
    Public Function SetAsNew(Optional ByRef strType As String = "", Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", Optional ByRef strSpecNm As String = "") As Boolean

        If IsNothing(strType) Then strType = ""

        SetDestinByType(strType, strRoleF, strDcName, strSpecNm, "")

        ' The template is always read from the current ConfigVer, never from the last-but-one one.
        If Not mstrTempFileNm = "" Then
            'normalmente buscaremos en la sfTemps
            mstrContent = rpU.LoadPlainText(rpSettings.ConfigVer.FoldersSystem & "\" & rpSettings.System_Renamed.SfTemps & "\" & mstrTempFileNm)

            If mstrContent = "" Then
                With mobjError
                    .ClassName = "CdatTXT"
                    .Description = rpLang("CdatTXT", 1, 1, 1) & strType & rpLang("CdatTXT", 1, 1, 2) & rpSettings.ConfigVer.FoldersSystem & "\" & rpSettings.System_Renamed.SfTemps & "\" & mstrTempFileNm & "'."
                    .Number = 1
                    .ProcedureName = "SetAsNew"
                End With

                mblnLoaded = False

                Exit Function
            End If

        End If

        mblnLoaded = True

        Return True

    End Function

    ''' <summary>
    ''' Empty content counts as a failure only when blnRequiredContent is set; the function then
    ''' returns False with Loaded cleared. Otherwise it returns True even for an empty read.
    ''' </summary>
    Public Function LoadFrom(ByRef strDestin As String, Optional ByVal blnRequiredContent As Boolean = False) As Boolean

        mstrContent = rpU.LoadPlainText(strDestin)

        If mstrContent = "" And blnRequiredContent Then
            With mobjError
                .ClassName = "CdatTXT"
                .Description = rpLang("CdatTXT", 1, 2, 1) & mstrType & rpLang("CdatTXT", 1, 2, 2) & strDestin & rpLang("CdatTXT", 1, 2, 3)
                .Number = 1
                .ProcedureName = "Load"
            End With

            mblnLoaded = False

        Else
            mblnLoaded = True
            Return True

        End If

    End Function

    Public Function Load(ByRef strType As String, Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", Optional ByRef strSpecNm As String = "", Optional ByVal blnLastButOne As Boolean = False, Optional blnEmptyIsNotError As Boolean = False) As Boolean

        SetDestinByType(strType, strRoleF, strDcName, strSpecNm, "", blnLastButOne)

        ' Content counts as required when there is an alternative folder to try or an empty file is
        ' not allowed; otherwise an empty read still counts as loaded.
        Load = LoadFrom(mstrFolder & "\" & mstrFileName, mstrAlterFld <> "" Or Not blnEmptyIsNotError)

        ' Example: "mask" with blnEmptyIsNotError True. The first read is strict because a
        ' fallback exists; if it comes back empty, the retry in FoldersSystem is lenient and
        ' succeeds even when empty.
        If Not Load And mstrAlterFld <> "" Then

            mstrFolder = mstrAlterFld

            Load = LoadFrom(mstrFolder & "\" & mstrFileName, Not blnEmptyIsNotError)

        End If

    End Function

    ''' <summary>
    ''' The file on disk is copied, not the content held in memory. The destination is strSrvFolder,
    ''' then strToRoleSF (or strRoleF if that is empty), then strDcName. Example: "S:", "adm", "d1"
    ''' gives "S:\adm\d1".
    ''' </summary>
    Public Function CopyTo(ByRef strSrvFolder As String, ByRef strType As String, Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", Optional ByRef strSpecNm As String = "", Optional ByRef blnDontChangeInfo As Boolean = False, Optional ByRef strToRoleSF As String = "") As Boolean

        Dim strDestinFolder As String

        On Error GoTo ErrHand

        SetDestinByType(strType, strRoleF, strDcName, strSpecNm, "")

        strDestinFolder = strSrvFolder
        If strToRoleSF <> "" Then
            strDestinFolder = strDestinFolder & "\" & strToRoleSF
        ElseIf strRoleF <> "" Then
            strDestinFolder = strDestinFolder & "\" & strRoleF
        End If
        If strDcName <> "" Then
            strDestinFolder = strDestinFolder & "\" & strDcName
        End If

        ' The result of the folder creation is ignored; a missing folder shows up as a failed
        ' copy.
        rpU.MakeFolderWay(strDestinFolder)

        'FileCopy no admite carpetas de red
        If rpU.CopyFile(mstrFolder & "\" & mstrFileName, strDestinFolder & "\" & mstrFileName, False) Then
            CopyTo = True
            Exit Function
        End If

' Reached both on a runtime error and when CopyFile returns False. In the second case
' Err.Description may be empty, and the function returns False.
ErrHand:

        mobjCopyErrProt.AddLine("|copy-from|" & mstrFolder & "\" & mstrFileName & "|to|" & strDestinFolder & "\" & mstrFileName, , rpSettings.ConfigVer.FoldersDevelopment & "\" & rpSettings.System_Renamed.FlDevlCopyErrProt)

        With mobjError
            .ClassName = "CdatTXT"
            .Description = rpLang("CdatTXT", 1, 3, 1) & mstrFolder & "\" & mstrFileName & rpLang("CdatTXT", 1, 3, 2) & strSrvFolder & "'." & vbCrLf & Err.Description
            .Number = 2
            .ProcedureName = "bdu.GenerateError001"
        End With
        Err.Clear()
        On Error GoTo 0

    End Function

    ''' <summary>
    ''' With strAsType, the destination is re-resolved and strAsRoleF overrides strRoleF. Otherwise
    ''' the folder and file name from the last resolving call are reused.
    ''' </summary>
    Public Function Save(Optional ByRef strAsType As String = "", Optional ByRef strRoleF As String = "", Optional ByRef strDcName As String = "", Optional ByRef strSpecNm As String = "", Optional ByRef strTarget As String = "", Optional ByRef strAsRoleF As String = "") As Boolean

        Dim strDestinFolder As String
        Dim blnHasIntervention As Boolean
        Dim objClient As CDatClient
        Dim strError As String = ""

        Save = False

        If IsNothing(strAsType) Then strAsType = ""
        If IsNothing(strSpecNm) Then strSpecNm = ""

        If strAsType <> "" Then
            SetDestinByType(strAsType, IIf(strAsRoleF <> "", strAsRoleF, strRoleF), strDcName, strSpecNm, strTarget)
        ElseIf mblnLboFile Then
            'se mantienen las definicioness de Load
            SetDestinByType(mstrType, mstrRole, mstrName, strSpecNm, strTarget)
        End If

        'la revision de carpeta no ocurre con la opcion as new
        If rpU.MyDir(mstrFolder, vbDirectory) = "" Then
            If rpU.MakeFolderWay(mstrFolder) = False Then GoTo ErrHand
        End If

        'el returned controla tambien si sera con barra inversa o normal
        blnHasIntervention = Not rpU.IsItHttpPath(mstrFolder) And LCase(Left(mstrFolder, 4)) <> "ftp:"

        If blnHasIntervention Then
            If InStr(mstrFolder, "/") > 0 Then mstrFolder = mstrFolder.Replace("/", "\")
        Else
            If InStr(mstrFolder, "\") > 0 Then mstrFolder = mstrFolder.Replace("\", "/")
        End If

        ' The FTP branch is chosen by strTarget. The content is staged under
        ' FoldersDevelopment\ftp-install, copied to the remote path, and the staged file is then
        ' removed.
        If LCase(Left(strTarget, 4)) = "ftp:" Then
            strDestinFolder = rpSettings.ConfigVer.FoldersDevelopment & "\ftp-install"
            If rpU.MakeFolderWay(strDestinFolder) = False Then GoTo ErrHand
            If rpU.SavePlainText(strDestinFolder & "\" & mstrFileName, mstrContent) = False Then GoTo ErrHand
            'copiar con ftp
            If rpU.CopyFile(strDestinFolder & "\" & mstrFileName, mstrFolder & "/" & mstrFileName, False) = False Then GoTo ErrHand
            'eliminar
            If rpU.RemoveFile(strDestinFolder & "\" & mstrFileName) = False Then GoTo ErrHand

        ElseIf rpU.IsItHttpPath(strTarget) Then
            'si la ruta es https
            objClient = rpU.GetHttpClient(strTarget, rpSettings.AppSettings.BasicServerFoldersSrvCombAuth)

            If objClient Is Nothing Then
                strError = rpLang("CdatTXT", 1, 5, 1) & strTarget & "'."
                GoTo ErrHand
            End If

            ' Success only when the client returns the exact string "ok".
            Save = objClient.SaveSingleFile(mstrContent, "txt", mstrFileName, mstrFolder, False, True, Nothing, False) = "ok"
            If Not Save Then GoTo ErrHand

        Else
            ' A failed local write is retried once in the fallback folder, if there is one.
            If rpU.SavePlainText(mstrFolder & "\" & mstrFileName, mstrContent) = False Then
                If mstrAlterFld <> "" Then
                    mstrFolder = mstrAlterFld
                    If rpU.SavePlainText(mstrFolder & "\" & mstrFileName, mstrContent) = False Then
                        GoTo ErrHand
                    End If
                Else
                    GoTo ErrHand
                End If
            End If

        End If

        Return True

' Only reached through GoTo, so Save stays False. The separator in the message follows the same
' local-or-remote rule as above.
ErrHand:

        With mobjError
            .ClassName = "CdatTXT"
            .Description = rpLang("CdatTXT", 1, 4, 1) & mstrFolder & IIf(blnHasIntervention, "\", "/") & mstrFileName & "'." & IIf(mstrType <> "", rpLang("CdatTXT", 1, 4, 2) & mstrType & "'.", "")
            .Number = 6
            .ProcedureName = "Save"
        End With

    End Function

    Public Sub AddText(ByRef strText As String)
        mstrContent = mstrContent & strText
    End Sub

    Public Sub AddLine(ByRef strText As String)
        ' The line break goes before the text, so on empty content the result starts with a blank
        ' line.
        mstrContent = mstrContent & vbNewLine & strText
    End Sub

    ''' <summary>
    ''' Inserts after the first match, ignoring case, or appends if there is no match. Example:
    ''' "abcXdef", find "x", insert "!": InStr gives 4, so intPos becomes 5 and the result is
    ''' "abcX!def". An empty strFind makes InStr return 1, so the text is inserted at the start.
    ''' </summary>
    Public Sub AfterText(ByRef strFind As String, ByRef strInsert As String)

        Dim intPos As Integer

        intPos = InStr(1, mstrContent, strFind, vbTextCompare)

        If intPos < 1 Then
            AddText(strInsert)
        Else
            intPos = intPos + Len(strFind)
            mstrContent = Left(mstrContent, intPos - 1) & strInsert & Mid(mstrContent, intPos)
        End If

    End Sub

    Public Sub ReplaceText(ByRef strFind As String, ByRef strInsert As String)
        ' Replaces every occurrence, ignoring case.
        mstrContent = Replace(mstrContent, strFind, strInsert, 1, -1, vbTextCompare)
    End Sub

    ''' <summary>
    ''' After a fallback in Load or Save, this returns the fallback folder.
    ''' </summary>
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

    ''' <summary>
    ''' Set only by SetAsNew and LoadFrom; Save and CopyTo leave it unchanged.
    ''' </summary>
    Public ReadOnly Property Loaded() As Boolean
        Get
            Loaded = mblnLoaded
        End Get
    End Property

    Public Property Content() As String
        Get
            Content = mstrContent
        End Get
        Set(ByVal Value As String)
            mstrContent = Value
        End Set
    End Property

    ''' <summary>
    ''' A single object that is overwritten on each failure and never cleared on success, so it can
    ''' still describe an earlier error.
    ''' </summary>
    Public ReadOnly Property RpError() As CError
        Get
            RpError = mobjError
        End Get
    End Property

End Class
