' Walks every application name in the settings' application node list and, for each one, every
' document type node the settings return for it, showing progress in the main form's wizard and
' calling MakeFilesForAppDocType for each pair. A blank application name stops the walk and
' records the failure in a CError object that callers read through RpError. MakeFilesForAppDocType
' returns True, so in the shown code only a blank name makes the walk fail. Option Compare Text
' makes the file's string comparisons case-insensitive.
Option Compare Text

Friend Class CblvCrpApplications
    ''' <summary>
    ''' Created once in the constructor and reused; FulfillTheErrorObj overwrites its fields, so it
    ''' holds only the latest failure.
    ''' </summary>
    Private mobjError As CError
    '
    Public Sub New()
        MyBase.New()
        mobjError = New CError()
    End Sub
    '
    Public Function MakeApplicationFiles() As Boolean
        ' Starts False so every early Exit Function reports failure; only a complete walk reaches
        ' the True at the end.
        MakeApplicationFiles = False
        Dim lstTypeNdLst As MSXML2.IXMLDOMNodeList
        Dim strApplication As String
        Dim shtTypeCounter As Short
        ' The counters are Short, so list lengths are cast to Int16; an empty list gives an upper
        ' bound of -1 and its loop body never runs, and a list longer than 32767 would overflow
        ' the cast.
        Dim shtApplicationCounter As Short
        '
        For shtApplicationCounter = 0 To CType(RpTransfer.rpSettings.AppSettings.ApplicationNdList.length - 1, Int16)
            '
            strApplication = Trim(RpTransfer.rpSettings.AppSettings.ApplicationNdList.item(shtApplicationCounter).text)
            '
            If strApplication = "" Then
                ' The application and type name arguments are left empty, so the error description
                ' carries neither.
                FulfillTheErrorObj(RpTransfer.rpLang("CblvCrpApplications", 1, 1, 1, False, "", False), 477, "MakeApplicationFiles", "", "")
                Exit Function
            End If
            '
            My.Forms.frmMain.WizardChangeLastButOneItem(RpTransfer.rpLang("CblvCrpApplications", 1, 2, 1, False, "", False) + strApplication)
            '
            lstTypeNdLst = RpTransfer.rpSettings.AppSettings.GetAppTypesTypeNdLst(strApplication)
            '
            For shtTypeCounter = 0 To CType(lstTypeNdLst.length - 1, Int16)
                '
                My.Forms.frmMain.WizardChangeLastButOneItem(RpTransfer.rpLang("CblvCrpApplications", 1, 3, 1, False, "", False) & lstTypeNdLst.item(shtTypeCounter).nodeValue)
                ' The first failing application/type pair ends both loops with the result still
                ' False; later pairs are skipped.
                If Not MakeFilesForAppDocType(strApplication, lstTypeNdLst.item(shtTypeCounter).nodeValue) Then
                    Exit Function
                End If
                '
            Next shtTypeCounter
        Next shtApplicationCounter
        '
        MakeApplicationFiles = True
        '
    End Function
    '
    Private Function MakeFilesForAppDocType(ByVal strApplication As String, ByVal strDocument As String) As Boolean
        '
        MakeFilesForAppDocType = True
        '
    End Function
    '
    Private Sub FulfillTheErrorObj(ByVal strDescrApndx As String, Optional ByVal intErrNo As Short = 477, Optional ByVal strProcdName As String = "MakeFilesForAppDocType", Optional ByVal strAppName As String = "", Optional ByVal strTypeName As String = "")
        With mobjError
            .ClassName = "CblvCrpApplications"
            ' IIf evaluates both branches, so the second localized text is fetched even when no
            ' type name is given; with app "A" and no type the description is the prefix, then "
            ' A", then ". " and the appendix.
            .Description = RpTransfer.rpLang("CblvCrpApplications", 1, 4, 1, False, "", False) & IIf(strAppName = "", "", " " + strAppName) & IIf(strTypeName = "", "", RpTransfer.rpLang("CblvCrpApplications", 1, 4, 2, False, "", False) + strTypeName) & ". " & strDescrApndx
            .Number = intErrNo
            .ProcedureName = strProcdName
            .Reference = ""
        End With
    End Sub
    '
    Public ReadOnly Property RpError() As CError
        '
        Get
            ' Returns the shared error object itself, so what a caller holds changes if another
            ' error is recorded later.
            Return mobjError
        End Get
        '
    End Property
End Class
