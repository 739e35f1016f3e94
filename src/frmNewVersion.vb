' Dialog that collects a caption, a folder and a three-part two-digit version number, then reports
' which button closed it. On load it localizes every text, forces Mode to "new" or "edit", and in
' new mode proposes numbers from the stored version list. Any change to a number rebuilds the
' folder text. The entry fields stay hidden until an importance is chosen or the mode is "edit",
' and Create/Save appear only once the caption is long enough. Callers set Mode, show the form,
' then read Result and VersionCode after it hides; Option Compare Text makes the mode checks
' case-insensitive.
Option Compare Text
Friend Class frmNewVersion
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Set to "cancel" on load and by Cancel, and to "create" or "save" only after CheckFilling
    ''' succeeds.
    ''' </summary>
    Private mstrResult As String
    ''' <summary>
    ''' Load replaces any value other than "new" or "edit" with "new".
    ''' </summary>
    Private mstrMode As String

#Region "Version code"


    ''' <summary>
    ''' Choosing an importance first recomputes the numbers, then reveals the fields, because
    ''' SelectedIndex is now at least 0.
    ''' </summary>
    Private Sub cmbVersionImportance_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmbVersionImportance.SelectedIndexChanged
        SetNumbersByVersionsImportance()
        SetControlsVisibility()
    End Sub


    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click

        Me.Hide()
        ' The caller reads Result only after the form is hidden, so setting it after Hide still
        ' works.
        mstrResult = "cancel"

    End Sub


    Private Sub cmdCreate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCreate.Click

        ' Create and Save validate the same way and differ only in the Result text they leave
        ' behind.
        If CheckFilling() Then
            Me.DialogResult = DialogResult.OK
            Me.Hide()
            mstrResult = "create"
        End If

    End Sub


    Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click

        If CheckFilling() Then
            Me.DialogResult = DialogResult.OK
            Me.Hide()
            mstrResult = "save"
        End If

    End Sub


    ''' <summary>
    ''' Empty fields are checked first with a localized message. After that, any non-empty text from
    ''' IsVersionDetailInWinCorrect is shown as the error itself. True means both checks passed.
    ''' </summary>
    Private Function CheckFilling() As Boolean

        If txtCaption.Text = "" _
            OrElse txtFolder.Text = "" _
            OrElse txtMajor.Text = "" _
            OrElse txtMinor.Text = "" _
            OrElse txtRevision.Text = "" Then

            Dim strModul As String = "frmNewVersion"
            MsgBox(RpTransfer.rpLang(strModul, 1, 1, 1, False, "", False), MsgBoxStyle.OkOnly, RpTransfer.rpData.Caption)
            Return False

        End If

        ' The property is read twice, once to test it and once to show it as the message.
        If RpTransfer.rpSettings.IsVersionDetailInWinCorrect <> "" Then
            MsgBox(RpTransfer.rpSettings.IsVersionDetailInWinCorrect, MsgBoxStyle.OkOnly, RpTransfer.rpData.Caption)
            Return False
        Else
            Return True
        End If

    End Function


    ''' <summary>
    ''' Priority: with no versions it proposes 01-00-00. If the last version was opened and has a
    ''' code, its numbers are copied. Otherwise the biggest code, or else the last version's
    ''' properties, is raised according to the importance.
    ''' </summary>
    Private Sub SetNumbersByVersionsImportance()

        ' Edit mode keeps the numbers the caller supplied.
        If mstrMode = "edit" Then Exit Sub

        With RpTransfer.rpSettings.AppSettings


            If RpTransfer.rpSettings.AppSettings.VersionsCount = 0 Then
                txtMajor.Text = "01"
                txtMinor.Text = "00"
                txtRevision.Text = "00"
                Exit Sub
            End If

            Dim curMajor As Short
            Dim curMinor As Short
            Dim curRevision As Short
            Dim strNumbers As String

            strNumbers = RpTransfer.rpSettings.AppSettings.MIGetLastVersionCode
            If RpTransfer.rpSettings.AppSettings.MIGetLastVersionOpened = "true" _
                And strNumbers <> "" Then
                ' Appending "--" guarantees at least three items, so "3-1" becomes {"3","1","",""}
                ' and is shown as 03, 01, 00.
                Dim strPolozky As String() = Split(strNumbers & "--", "-")
                txtMajor.Text = Strings.Right("00" & strPolozky(0), 2)
                txtMinor.Text = Strings.Right("00" & strPolozky(1), 2)
                txtRevision.Text = Strings.Right("00" & strPolozky(2), 2)
                Exit Sub

            End If

            strNumbers = RpTransfer.rpSettings.AppSettings.MIGetTheBigestVersionCode
            If strNumbers <> "" Then

                Dim strPolozky As String() = Split(strNumbers & "--", "-")
                curMajor = RpTransfer.rpU.ConvStrToInt(strPolozky(0))
                curMinor = RpTransfer.rpU.ConvStrToInt(strPolozky(1))
                curRevision = RpTransfer.rpU.ConvStrToInt(strPolozky(2))

            Else
                ' The leading "0" turns an empty property value into 0 instead of a conversion
                ' error.
                curMajor = CShort("0" & .VersionsLastVersionPropertyValue("major"))
                curMinor = CShort("0" & .VersionsLastVersionPropertyValue("minor"))
                curRevision = CShort("0" & .VersionsLastVersionPropertyValue("revision"))

            End If

                ' Index 0 raises major, 1 raises minor, and anything else raises revision,
                ' including -1 on first load. From 02-05-03 these give 03-00-00, 02-06-00 and
                ' 02-05-04. Right(…,2) turns 99+1 into "00".
                If cmbVersionImportance.SelectedIndex = 0 Then
                    'major number
                    txtMajor.Text = Strings.Right("00" & CStr(curMajor + 1), 2)
                    txtMinor.Text = "00"
                    txtRevision.Text = "00"

            ElseIf cmbVersionImportance.SelectedIndex = 1 Then
                'minor number
                txtMajor.Text = Strings.Right("00" & CStr(curMajor), 2)
                txtMinor.Text = Strings.Right("00" & CStr(curMinor + 1), 2)
                txtRevision.Text = "00"

            Else
                'reviision number
                txtMajor.Text = Strings.Right("00" & CStr(curMajor), 2)
                txtMinor.Text = Strings.Right("00" & CStr(curMinor), 2)
                txtRevision.Text = Strings.Right("00" & CStr(curRevision + 1), 2)

            End If

        End With

    End Sub


    ''' <summary>
    ''' Each part is padded and cut to its last two characters, so "7", "12" and "3" give
    ''' "07-12-03".
    ''' </summary>
    Public ReadOnly Property VersionCode As String
        Get

            Dim strNumbers As String

            strNumbers = Strings.Right("00" & txtMajor.Text, 2)
            strNumbers = strNumbers & "-" & Strings.Right("00" & txtMinor.Text, 2)
            strNumbers = strNumbers & "-" & Strings.Right("00" & txtRevision.Text, 2)

            Return strNumbers

        End Get

    End Property


    ''' <summary>
    ''' blnIsNew is true in edit mode or once an importance is picked. blnSet additionally needs a
    ''' trimmed caption longer than three characters, so "v1.0" qualifies and "abc" does not.
    ''' </summary>
    Private Sub SetControlsVisibility()

        ' The earlier visibility lets focus jump to the caption only when the fields first appear,
        ' not on every key press.
        Dim blnCaptionExistingLocation As Boolean = txtCaption.Visible

        Dim blnSet As Boolean = False
        Dim blnIsNew As Boolean = False

        If mstrMode = "edit" Then blnIsNew = True
        If cmbVersionImportance.SelectedIndex >= 0 Then blnIsNew = True

        If blnIsNew _
            And Len(Trim(txtCaption.Text)) > 3 _
            Then
            blnSet = True
        End If

        txtCaption.Visible = blnIsNew
        txtFolder.Visible = blnIsNew
        txtMajor.Visible = blnIsNew
        txtMinor.Visible = blnIsNew
        txtRevision.Visible = blnIsNew

        lblCaption.Visible = blnIsNew
        lblFolder.Visible = blnIsNew
        lblMajor.Visible = blnIsNew
        lblMinor.Visible = blnIsNew
        lblRevision.Visible = blnIsNew

        ' The large picture shows while the importance is still being chosen, and the small one
        ' once the fields appear.
        pctBig.Visible = Not blnIsNew
        pctSmall.Visible = blnIsNew

        cmdCreate.Visible = blnSet
        cmdSave.Visible = blnSet

        If Not blnIsNew Then
            cmbVersionImportance.Focus()
        ElseIf txtCaption.Visible And Not blnCaptionExistingLocation Then
            txtCaption.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Keeps only the last two characters of the major number, left-padding with zeros.
    ''' </summary>
    Private Sub CutNumbers()
        txtMajor.Text = Strings.Right("00" & txtMajor.Text, 2)
    End Sub


    ''' <summary>
    ''' Returns the last intNumberLen characters (clamped to 1..10, default 2) after removing every
    ''' non-digit that falls within those positions. "1a" becomes "0000000000001a", the 'a' is
    ''' removed, and "01" is returned.
    ''' </summary>
    Private Function ClearVersionSubNumber(ByRef txtSubNumber As String, _
                                           Optional ByRef intNumberLen As Short = 0) As String

        If IsNothing(intNumberLen) Then intNumberLen = 2

        If intNumberLen <= 0 Then intNumberLen = 2
        If intNumberLen > 10 Then intNumberLen = 10

        Dim strNumber As String
        Dim shtX As Short
        Dim shtCurChar As Short

        ' Twelve leading zeros guarantee digits remain to fill every position up to the
        ' ten-character limit.
        strNumber = "000000000000" & txtSubNumber

        For shtX = 1 To intNumberLen

            ' Right(strNumber, shtX) starts at the character shtX places from the end, so Asc
            ' reads exactly that position.
            shtCurChar = Asc(Strings.Right(strNumber, shtX))

            Do Until shtCurChar >= 48 And shtCurChar <= 57

                ' Drops the offending character, which shifts the characters to its left into that
                ' position, and the check repeats.
                strNumber = Strings.Left(strNumber, Len(strNumber) - shtX) _
                           & Strings.Right(strNumber, shtX - 1)

                shtCurChar = Asc(Strings.Right(strNumber, shtX))

            Loop

        Next shtX

        strNumber = Strings.Right(strNumber, intNumberLen)

        Return strNumber

    End Function


    ''' <summary>
    ''' For example 01, 00, 00 gives "ver01-00-00". Any typed folder text is overwritten whenever a
    ''' number changes.
    ''' </summary>
    Private Sub SetFolderByNumbers()
        txtFolder.Text = "ver" & txtMajor.Text & "-" & txtMinor.Text & "-" & txtRevision.Text
    End Sub


#End Region

#Region "Properties"

    Public ReadOnly Property Result() As String
        Get

            Return mstrResult

        End Get
    End Property


    ''' <summary>
    ''' Setting "edit" locks the numbers and the importance list; any other value unlocks them.
    ''' </summary>
    Property Mode() As String
        Get

            Return mstrMode

        End Get
        Set(value As String)

            mstrMode = value

            If mstrMode = "edit" Then
                txtMajor.Enabled = False
                txtMinor.Enabled = False
                txtRevision.Enabled = False
                cmbVersionImportance.Enabled = False

            Else
                txtMajor.Enabled = True
                txtMinor.Enabled = True
                txtRevision.Enabled = True
                cmbVersionImportance.Enabled = True

            End If

        End Set

    End Property

#End Region

#Region "Events"

    Private Sub txtMajor_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
                            Handles txtMajor.TextChanged

        SetFolderByNumbers()

    End Sub

    ''' <summary>
    ''' On leaving, non-digits are stripped and the value is padded to two digits, so "5" becomes
    ''' "05".
    ''' </summary>
    Private Sub txtMajor_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
                            Handles txtMajor.Leave

        txtMajor.Text = ClearVersionSubNumber(txtMajor.Text)
        SetFolderByNumbers()

    End Sub

    Private Sub txtMinor_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
                            Handles txtMinor.TextChanged

        SetFolderByNumbers()

    End Sub

    Private Sub txtMinor_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
                            Handles txtMinor.Leave

        txtMinor.Text = ClearVersionSubNumber(txtMinor.Text)
        SetFolderByNumbers()

    End Sub

    Private Sub txtRevision_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
                    Handles txtRevision.TextChanged

        SetFolderByNumbers()

    End Sub

    Private Sub txtRevision_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) _
                            Handles txtRevision.Leave

        txtRevision.Text = ClearVersionSubNumber(txtRevision.Text)
        SetFolderByNumbers()

    End Sub


    ''' <summary>
    ''' The localized texts are fetched by module name and numeric keys. Result starts as "cancel"
    ''' so that closing by other means reads as cancelled.
    ''' </summary>
    Private Sub frmNewVersion_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Const strModule As String = "frmNewVersion"

        cmdCreate.Text = RpTransfer.rpLang(strModule, 51, 1, 1, False, "", False)
        cmdSave.Text = RpTransfer.rpLang(strModule, 51, 2, 1, False, "", False)
        cmdCancel.Text = RpTransfer.rpLang(strModule, 51, 3, 1, False, "", False)

        cmbVersionImportance.Items.Clear()

        ' The order matters: indexes 0, 1 and 2 map to major, minor and revision in
        ' SetNumbersByVersionsImportance.
        cmbVersionImportance.Items.AddRange(New Object(2) {"A. " & RpTransfer.rpLang(strModule, 51, 4, 1, False, "", False), _
                                        "B. " & RpTransfer.rpLang(strModule, 51, 4, 2, False, "", False), _
                                        "C. " & RpTransfer.rpLang(strModule, 51, 4, 3, False, "", False)})

        lblCaption.Text = RpTransfer.rpLang(strModule, 51, 5, 1, False, "", False)
        lblFolder.Text = RpTransfer.rpLang(strModule, 51, 6, 1, False, "", False)

        lblVersionNumbers.Text = RpTransfer.rpLang(strModule, 51, 7, 1, False, "", False)
        lblVersionImportance.Text = RpTransfer.rpLang(strModule, 51, 8, 1, False, "", False)

        Me.Text = RpTransfer.rpLang(strModule, 51, 9, 1, False, "", False)

        mstrResult = "cancel"

        Select Case mstrMode
            Case "new", "edit"
            Case Else
                mstrMode = "new"
        End Select

        If mstrMode = "new" Then
            txtCaption.Text = ""
            txtFolder.Text = ""

            ' No importance is selected yet, so the proposal is a revision increment.
            SetNumbersByVersionsImportance()
            SetFolderByNumbers()

        End If
    End Sub

    ''' <summary>
    ''' Visibility is re-evaluated each time the form is shown or regains focus.
    ''' </summary>
    Private Sub frmNewVersion_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        SetControlsVisibility()
    End Sub

    Private Sub txtCaption_KeyUp(sender As Object, e As KeyEventArgs) Handles txtCaption.KeyUp

        ' Rechecking on every key lets Create/Save appear as soon as the caption passes three
        ' characters.
        SetControlsVisibility()

        ' Enter saves only when Save is visible, after removing line breaks from the caption; it
        ' never triggers Create.
        If e.KeyValue = Keys.Return And cmdSave.Visible Then
            txtCaption.Text = Replace(txtCaption.Text, vbCrLf, "")
            cmdSave_Click(cmdSave, e)
        End If

    End Sub

#End Region

End Class
