' Holds one DAD XML document in an MSXML DOM and moves it between memory and disk. A type string
' picks the folder, the file name and an optional fallback folder. Load, Save and CopyTo each run
' SetDestinByType first, so the shared folder and file fields always match the last type used.
' Load and Save try the main folder and then the fallback folder. Failures go into mobjError
' instead of being raised, so callers must check the Boolean result and RpError. Option Compare
' Text makes the type comparisons case-insensitive, so "Version" matches the "version" case.
Option Compare Text

Friend Class CdatDAD

    ''' <summary>
    ''' Used only on the failure path of CopyTo, to append one line per failed copy to the
    ''' copy-error protocol file.
    ''' </summary>
    Private mobjCopyErrProt As New CDatTxtProtocol
    Private mobjDOM As New MSXML2.DOMDocument60
    Private mstrFolder As String
    Private mstrFileName As String
    Private mstrAlterFolder As String 'AlterFolder es donde está o debiera estar el DAD. Dicho de otro modo: Está o debe estar la misma subcarpeta de 'versions' pero bajo rpSettings.AppSettings.BasicReplicFoldersAppSyst , en versiones de rp igual o posterior a 8.20.35. En la interface no hay manera de cambiar esta ubicación, a diferencia de Folders.
    Private mstrRoleSubFolder As String
    Private mblnBrCleared As Boolean = False 'La ubicación historia de mudar roles se inicializa en Class de CdatRolesAndConnectorsGroup, pero una vez guardada se mantiene.
    Private mblnLoaded As Boolean 'El valor false de mblnBrCleared es útil pq permite saber que la ubicación de copia de DSA ha cambiado (útil también en el control de actualización).
    Private mstrType As String
    ''' <summary>
    ''' Shared by Load, Save and CopyTo; each failure replaces the content left by an earlier one.
    ''' </summary>
    Private mobjError As New CError

    ''' <summary>
    ''' Because strType is ByRef, a caller passing Nothing or "" gets its variable changed to
    ''' "version". The result stays False unless the load succeeds.
    ''' </summary>
    Public Function Load(Optional ByRef strType As String = "", Optional blnLastButOne As Boolean = False) As Boolean

        Dim blnAlterFolder As Boolean
        Dim blnLoad As Boolean

        If IsNothing(strType) Then strType = ""
        If strType = "" Then strType = "version"
        SetDestinByType(strType, blnLastButOne)
        Try
            ' MSXML load reports a parse or missing-file failure by returning False; the Try also
            ' turns any COM exception into False.
            blnLoad = mobjDOM.load(mstrFolder & "\" & mstrFileName)
        Catch ex As Exception
            blnLoad = False
        End Try
        ' Only the version, history, cloned and ver-hist types set a fallback folder, so role
        ' types get a single attempt.
        If Not blnLoad And mstrAlterFolder <> "" Then
            blnAlterFolder = True
            Try
                blnLoad = mobjDOM.load(mstrAlterFolder & "\" & mstrFileName)
            Catch ex As Exception
                blnLoad = False
            End Try
        End If
        ' The message names the folder tried last, because parseError describes only the most
        ' recent load attempt.
        If Not blnLoad Then
            mobjError.AdoptContent(bdGenerateError001(rpLang("CdatDAD", 1, 1, 1, False, "", False) & _
                                                      IIf(blnLastButOne, rpLang("CdatDAD", 1, 1, 2, False, "", False), "") & _
                                                      rpLang("CdatDAD", 1, 1, 3, False, "", False) & strType & ") '" & _
                                                      IIf(blnAlterFolder, mstrAlterFolder, mstrFolder) & "\" & _
                                       mstrFileName & "'. " & mobjDOM.parseError.reason & vbCrLf & mobjDOM.parseError.srcText))
            mblnLoaded = False
        Else
            ' The version attribute is overwritten with the current configuration version,
            ' whatever the file held, before the document is handed to CheckOnlyForUpgrade.
            DocumentElement.setAttribute("version", rpSettings.ConfigVer.WholeVersCode)
            rpU.CheckOnlyForUpgrade(DocumentElement)
            mblnBrCleared = False
            mblnLoaded = True
            Load = True
        End If

    End Function
    Public Sub SetAsNew()

        ' Builds a bare DAD root with zeroed counters. Folder and file name are blanked, so a
        ' later Save("") has no destination; Save must be given a type.
        mobjDOM.loadXML("<?xml version=""1.0"" encoding=""utf-8""?><DAD the-biggest-id='0' maxlen_a_table='0' maxlen_f_name='0' maxlen_f_x-source='0' version='" & rpSettings.ConfigVer.WholeVersCode & "' folder-version=''/>")
        mblnBrCleared = False
        mblnLoaded = True
        mstrFolder = ""
        mstrFileName = ""

    End Sub
    Public Function Save(Optional ByRef strType As String = "") As Boolean

        Dim strError As String = ""

        ' An empty DOM, such as one whose load failed, is reported as an error and nothing is
        ' written.
        If mobjDOM.documentElement Is Nothing Then
            mobjError.AdoptContent(bdGenerateError006(rpLang("RpTransfer", 1, 4, 1, False, "", False) & strType))
        Else
            If IsNothing(strType) Then strType = ""
            ' With strType "", SetDestinByType exits before touching folder and file name but
            ' clears the fallback folder. The document is then saved back to the last resolved
            ' location, with no fallback.
            SetDestinByType(strType)
            rpU.SetReplicHeadAtts(mobjDOM)
            ' Pruning changes the in-memory document too, not just the written file.
            ClearEmptyDocArrays()
            ' An empty main folder comes from history or cloned when FoldersAppSyst is blank. The
            ' fallback is then used, and mstrFolder is set to it so Folder and the error message
            ' report where the file actually went.
            If mstrFolder = "" And mstrAlterFolder <> "" Then 'si no existe mstrFolder ya sobreentendemos q no exist mstrAlterFolder.
                If rpU.MakeFolderWay(mstrAlterFolder, False, False) Then
                    mstrFolder = mstrAlterFolder
                    strError = rpU.SaveDOM(mobjDOM, mstrAlterFolder & "\" & mstrFileName, False)
                Else
                    strError = "Unexisting folder."
                End If
            Else
                If rpU.MakeFolderWay(mstrFolder, False, False) Then
                    strError = rpU.SaveDOM(mobjDOM, mstrFolder & "\" & mstrFileName, False)
                    ' SaveDOM signals success with an empty string. Any other text triggers one
                    ' retry in the fallback folder, if one is set.
                    If strError <> "" Then
                        If mstrAlterFolder <> "" Then
                            If rpU.MakeFolderWay(mstrAlterFolder, False, False) Then
                                mstrFolder = mstrAlterFolder
                                strError = rpU.SaveDOM(mobjDOM, mstrFolder & "\" & mstrFileName, False)
                            Else
                                strError = "Unexisting folder."
                            End If
                        End If
                    End If
                Else
                    strError = "Unexisting folder."
                End If
            End If
            If strError <> "" Then
                mobjError.AdoptContent(bdGenerateError006(rpLang("CdatDAD", 1, 2, 1, False, "", False) & strType & ") '" & mstrFolder & "\" & mstrFileName & "'." & vbCrLf & strError))
            Else
                Save = True
            End If
        End If

    End Function
    ''' <summary>
    ''' The three passes must run in this order, because each pass can empty the parents checked by
    ''' the next. For example, a DocumentGroup holding one document whose only array has no field
    ''' loses all three levels in one call.
    ''' </summary>
    Private Sub ClearEmptyDocArrays()

        Dim objNL As MSXML2.IXMLDOMNodeList
        Dim objElem As MSXML2.IXMLDOMElement

        '1. Clear all arrays without fields
        objNL = mobjDOM.selectNodes(rDdU.DadDocRef & "/array[not(field)]")
        For Each objElem In objNL
            objElem.parentNode.removeChild(objElem)
        Next
        '2. Clear all documents without arrays
        objNL = mobjDOM.selectNodes(rDdU.DadDocRef & "[not(array)]")
        For Each objElem In objNL
            objElem.parentNode.removeChild(objElem)
        Next
        '3. Clear all DocumentGroups without documents
        objNL = mobjDOM.selectNodes("/DAD/DocumentGroup[not(document)]")
        For Each objElem In objNL
            objElem.parentNode.removeChild(objElem)
        Next

    End Sub
    ''' <summary>
    ''' blnLastButOne switches every path drawn from the configuration to the last-but-one
    ''' configuration (ConfigVerLbo). Folder-level app settings are not affected.
    ''' </summary>
    Private Sub SetDestinByType(ByRef strType As String, Optional blnLastButOne As Boolean = False)

        Dim objConfigVer As CdatConfigVer
        If blnLastButOne Then
            objConfigVer = rpSettings.ConfigVerLbo
        Else
            objConfigVer = rpSettings.ConfigVer
        End If

        mstrType = strType
        ' Cleared on every call so that a role subfolder or fallback folder from an earlier type
        ' never carries over.
        mstrRoleSubFolder = ""
        mstrAlterFolder = ""

        Select Case strType

            Case "" '{development}
                Exit Sub
            Case "version" '{development}
                mstrFolder = objConfigVer.FoldersDevelopment
                mstrFileName = rpSettings.System_Renamed.FlDevlDAD
                mstrAlterFolder = objConfigVer.FoldersDevelopmentRemake 'no hay manera de cambiarla, a tenor de Folders
            ' History and cloned share one file name and differ only in the extra cloned
            ' subfolder, for both the main and the fallback path.
            Case "history" '{AppSyst}
                If objConfigVer.FoldersAppSyst <> "" Then
                    mstrFolder = objConfigVer.FoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppData
                Else
                    mstrFolder = "" 'se permite borra el acceso a la ruta, con lo cual no se pte guardado.
                End If
                mstrFileName = rpSettings.System_Renamed.FlSystemHistoryDAD
                mstrAlterFolder = rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppData
            Case "cloned" '{AppSyst}
                If objConfigVer.FoldersAppSyst <> "" Then
                    mstrFolder = objConfigVer.FoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppData & "\" & rpSettings.System_Renamed.SfCloned
                Else
                    mstrFolder = "" 'se permite borra el acceso a la ruta, con lo cual no se pte guardado.
                End If
                mstrFileName = rpSettings.System_Renamed.FlSystemHistoryDAD
                mstrAlterFolder = rpSettings.AppSettings.BasicReplicFoldersAppSyst & "\" & rpSettings.System_Renamed.SfAppData & "\" & rpSettings.System_Renamed.SfCloned
            Case "ver-hist" '{development}
                mstrFolder = objConfigVer.FoldersDevelopment
                mstrFileName = rpSettings.System_Renamed.FlDevlHistDAD
                ' The ver-hist fallback comes from app settings, choosing the last-but-one
                ' reference when asked.
                mstrAlterFolder = CStr(IIf(blnLastButOne, rpSettings.AppSettings.VersionsDevelopmentRefLbo, rpSettings.AppSettings.VersionsDevelopmentRef))
            ' Any other type is a role. A type of exactly 8 characters is itself the role
            ' subfolder and selects the roles DAD file. A longer type uses the part before the
            ' hyphen, as returned by SubstrBefore, and selects the roles history file. For
            ' example, "ABCD1234" and "ABCD1234-x" share a subfolder but use different files.
            Case Else
                If Len(strType) = 8 Then
                    mstrRoleSubFolder = strType
                    mstrFileName = rpSettings.System_Renamed.FlOutputRolesDAD
                Else
                    mstrRoleSubFolder = rpU.SubstrBefore(strType, "-")
                    mstrFileName = rpSettings.System_Renamed.FlOutputRolesHistDAD
                End If
                If blnLastButOne Then
                    ' Last-but-one role files are read from the versions tree under
                    ' BasicReplicFoldersVersions, beneath the database subfolder, rather than from
                    ' the roles subfolder of the current version folder.
                    mstrFolder = rpSettings.AppSettings.BasicReplicFoldersVersions & "\" & objConfigVer.FoldersVersionSubFolder & "\" & rpSettings.System_Renamed.SfDatabase & "\" & mstrRoleSubFolder
                Else
                    mstrFolder = objConfigVer.FoldersVersion & "\" & rpSettings.System_Renamed.SfRoles & "\" & mstrRoleSubFolder
                End If

        End Select

    End Sub
    ''' <summary>
    ''' Copies the resolved file into strSrvFolder, creating that folder when MyDir finds nothing.
    ''' Both a False from CopyFile and any runtime error reach ErrH, which logs the copy and returns
    ''' False. In the first case Err.Description is empty, so the message ends after the target
    ''' folder.
    ''' </summary>
    Public Function CopyTo(ByRef strSrvFolder As String, ByRef strType As String, Optional ByRef blnDontChangeInfo As Boolean = False, Optional blnFromLastButOne As Boolean = False) As Boolean

        On Error GoTo ErrH

        SetDestinByType(strType, blnFromLastButOne)
        ' blnDontChangeInfo suppresses the progress line shown in the main window's wizard.
        If Not blnDontChangeInfo Then frmMain.WizardChangeLastItem(rpLang("CdatDAD", 1, 3, 1, False, "", False) & mstrFileName)
        If rpU.MyDir(strSrvFolder, vbDirectory) = "" Then rpU.MakeFolderWay(strSrvFolder, False, False)
        If Not rpU.CopyFile(mstrFolder & "\" & mstrFileName, strSrvFolder & "\" & mstrFileName, False) Then

        Else
            On Error GoTo 0
            Return True
        End If

ErrH:
        ' The protocol file always sits in the development folder of the current configuration,
        ' even when the copy used the last-but-one paths.
        mobjCopyErrProt.AddLine("|copy-from|" & mstrFolder & "\" & mstrFileName & "|to|" & strSrvFolder & "\" & mstrFileName, True, rpSettings.ConfigVer.FoldersDevelopment & "\" & rpSettings.System_Renamed.FlDevlCopyErrProt)
        With mobjError
            .ClassName = "CdatDAD"
            .Description = rpLang("CdatDAD", 1, 4, 1, False, "", False) & mstrFolder & "\" & mstrFileName & rpLang("CdatDAD", 1, 4, 2, False, "", False) & strSrvFolder & "'." & vbCrLf & Err.Description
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
    Public ReadOnly Property DocumentElement() As MSXML2.IXMLDOMElement
        Get
            DocumentElement = mobjDOM.documentElement
        End Get
    End Property
    Public ReadOnly Property FileName() As String
        Get
            FileName = mstrFileName
        End Get
    End Property
    Public ReadOnly Property Loaded() As Boolean
        Get
            Loaded = mblnLoaded
        End Get
    End Property
    Public ReadOnly Property BranchCleared() As Boolean
        Get
            BranchCleared = mblnBrCleared
        End Get
    End Property
    Public Property DOM() As MSXML2.DOMDocument60
        Get
            ' A first read triggers a lazy load of the version type. If that load fails, the
            ' getter still returns the DOM, possibly empty, and RpError holds the reason.
            If Not mblnLoaded Then Me.Load("", False)
            DOM = mobjDOM
        End Get
        Set(value As MSXML2.DOMDocument60)
            ' Marking the assigned document as loaded stops the getter from replacing it with the
            ' file from disk.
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
    ''' <summary>
    ''' These wrappers query or build on the held DOM directly and never trigger the lazy load that
    ''' the DOM property does.
    ''' </summary>
    Public Function SelectSingleNode(ByRef strQuery As String) As MSXML2.IXMLDOMNode
        SelectSingleNode = mobjDOM.selectSingleNode(strQuery)
    End Function
    Public Function SelectNodes(ByRef strQuery As String) As MSXML2.IXMLDOMNodeList
        SelectNodes = mobjDOM.selectNodes(strQuery)
    End Function
    Public Function CreateElement(ByRef strName As String) As MSXML2.IXMLDOMElement
        CreateElement = mobjDOM.createElement(strName)
    End Function
    Public Function AppendChild(ByRef objNewRootElem As MSXML2.IXMLDOMElement) As MSXML2.IXMLDOMElement
        AppendChild = mobjDOM.appendChild(objNewRootElem)
    End Function
    ''' <summary>
    ''' Only the DOM getter reacts to this flag, and it reloads the version type, whatever type was
    ''' loaded before.
    ''' </summary>
    Public Sub SetUnloaded() 'permite que cuando se llame de nuevo loadDADConfig se lea el fichero xmlConfig de disco duro en lugar de la memoria sin hacer saveDOM.
        mblnLoaded = False
    End Sub
#Region "Class_Initialize()"
    Private Sub Class_Initialize_Renamed()

        ' Set explicitly so that the predicate queries used here and by callers, such as
        ' [not(field)], are evaluated as XPath.
        mobjDOM.setProperty("SelectionLanguage", "XPath")

    End Sub
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
#End Region

End Class
