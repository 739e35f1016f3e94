' A dialog that collects a label and a subfolder for adding, renaming or duplicating a tool task.
' The caller sets EditMode before showing it. Activated fills the text boxes once per opening. OK
' passes both texts to the fTools request that matches the mode. Cancel and closing clear the
' opened flag so the next activation fills the boxes again.
Option Compare Text

Friend Class frmToolTaskNm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Option Compare Text makes every comparison against these mode strings case-insensitive.
    ''' </summary>
    Private mstrEditMode As String     '[add][rename][duplicate]
    ''' <summary>
    ''' Set after the first fill, so later activations, such as returning from an alert, keep what
    ''' the user typed.
    ''' </summary>
    Private mblnOpened As Boolean

    Private Sub cmdCancel_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdCancel.Click
        mblnOpened = False
        Me.Hide()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdOK.Click
        Dim blnOK As Boolean
        Select Case EditMode
            Case "add"
                ' The extra parentheses make each argument an expression, so a ByRef parameter
                ' cannot write back into the text box.
                blnOK = fTools.AddTaskRequest((txtSubFolder.Text), (txtLabel.Text))
            Case "rename"
                blnOK = fTools.RenameTaskRequest((txtSubFolder.Text), (txtLabel.Text))
            Case "duplicate"
                blnOK = fTools.DuplicateTaskRequest((txtSubFolder.Text), (txtLabel.Text))
            Case Else : Exit Sub
        End Select
        ' On a false result the dialog stays open with the flag still set, so the user can correct
        ' the entries.
        If Not blnOK Then Exit Sub
        mblnOpened = False
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub frmTaskName_Activated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Activated
        If mblnOpened Then Exit Sub
        Select Case mstrEditMode
            Case "rename"
                If fTools.data.Settings.ActualToolTaskElem Is Nothing Then
                    alert(ftLang("frmALL", 2, 5, 1))
                    Me.Hide()
                    Exit Sub
                End If
                txtLabel.Text = fTools.data.Settings.ActualToolTaskLabel
                txtSubFolder.Text = fTools.data.Settings.ActualToolTaskSubfolder
            Case "duplicate"
                If fTools.data.Settings.ActualToolTaskElem Is Nothing Then
                    alert(ftLang("frmALL", 2, 6, 1))
                    Me.Hide()
                End If
                ' For example, label "Build" and subfolder "build" become "Build 2" and "build-2".
                txtLabel.Text = fTools.data.Settings.ActualToolTaskLabel & " 2"
                txtSubFolder.Text = fTools.data.Settings.ActualToolTaskSubfolder & "-2"
            Case "add"
                txtLabel.Text = ""
                txtSubFolder.Text = ""
            Case Else
                Me.Hide()
        End Select
        txtLabel.Focus()
        mblnOpened = True
    End Sub

    Private Sub frmTaskName_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Me.Load
    End Sub

    Public Property EditMode() As String
        Get
            EditMode = mstrEditMode
        End Get
        Set(ByVal Value As String)
            mstrEditMode = Value
        End Set
    End Property

    Private Sub Form_Terminate_Renamed()
        cmdCancel_Click(cmdCancel, New System.EventArgs())
    End Sub

    Private Sub frmTaskName_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles Me.FormClosed
        ' Closing runs the cancel logic, so the flag is reset for the next opening.
        cmdCancel_Click(cmdCancel, New System.EventArgs())
    End Sub

    Private Sub txtLabel_TextChanged(sender As Object, e As EventArgs) Handles txtLabel.TextChanged
        ' Only a new task's subfolder follows the label; rename and duplicate keep the subfolder
        ' the user sees.
        If EditMode = "add" Then txtSubFolder.Text = rpU.ConvertToQName(txtLabel.Text)
    End Sub
    'load language
    Private Sub SetFormTexts()

        Me.Text = ftLang("frmToolsAll", 3, 5, 1)
        lblSrvDescr.Text = ftLang("frmToolsAll", 3, 6, 1)
        lblLabel.Text = ftLang("frmToolsAll", 3, 7, 1)
        lblSubFolder.Text = ftLang("frmToolsAll", 3, 8, 1)
        cmdCancel.Text = ftLang("frmToolsAll", 3, 9, 1)

    End Sub

End Class
