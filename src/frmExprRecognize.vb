' A two-way converter between expression text and its recognized form. Analyse sends the input box
' through objSpecFns.RecognizeExpression into the output box, and Synthesise sends the output box
' back through rpU.TranslateExpress into the input box. On load the captions are localized, and if
' exactly one box already holds text, the matching conversion runs.
Option Compare Text
Option Strict On
Option Explicit On
Friend Class frmExprRecognize
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' objSpecFns stays alive for the whole form, so its RpError carries over between clicks until
	''' it is reset.
	''' </summary>
	Dim objSpecFns As New CblvCmpSpecFuns

	Private Sub SyntetiseExpr()
		' Any runtime error jumps to L0, which clears it and shows a localized message instead of
		' raising it.
		On Error GoTo L0
		txtInput.Text = rpU.TranslateExpress(txtOutput.Text, True, False)
		Exit Sub
L0:
        Err.Clear()
        MsgBox(rpLang("frmExprRecognize", 1, 1, 1, False, "", False), , rpData.Caption)
	End Sub

	
	Private Sub AnalyseExpr()
		On Error GoTo L0
		' The checkbox state goes in as the third argument.
		txtOutput.Text = objSpecFns.RecognizeExpression(txtInput.Text, "", CBool(IIf(chkOneEqualAssignPossible.CheckState = CheckState.Checked, True, False)), False, False)
		If objSpecFns.RpError.Number <> 0 Then
			txtOutput.Text = rpLang("frmExprRecognize", 1, 2, 1, False, "", False) & vbNewLine & _
							objSpecFns.RpError.Description
		End If
		' Zeroing the shared error number after it is shown keeps this failure from lingering in
		' objSpecFns.
		objSpecFns.RpError.Number = 0
		Exit Sub
L0:
        Err.Clear()
        MsgBox(rpLang("frmExprRecognize", 1, 3, 1, False, "", False), , rpData.Caption)
	End Sub

    Private Sub cmdAnalyse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAnalyse.Click
        AnalyseExpr()
    End Sub

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdSyntetise_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSyntetise.Click
        SyntetiseExpr()
    End Sub

    Private Sub frmExprRecognize_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        cmdSyntetise.Text = rpLang("frmExprRecognize", 51, 1, 1, False, "", False)
        cmdAnalyse.Text = rpLang("frmExprRecognize", 51, 2, 1, False, "", False)
        cmdClose.Text = rpLang("frmExprRecognize", 51, 3, 1, False, "", False)
        chkOneEqualAssignPossible.Text = rpLang("frmExprRecognize", 51, 4, 1, False, "", False)
        Label2.Text = rpLang("frmExprRecognize", 51, 5, 1, False, "", False)
        Label1.Text = rpLang("frmExprRecognize", 51, 6, 1, False, "", False)
        Me.Text = rpLang("frmExprRecognize", 51, 7, 1, False, "", False)
        ' If both boxes are filled, or both are empty, neither conversion runs.
        If txtOutput.Text <> vbNullString And txtInput.Text = vbNullString Then
            SyntetiseExpr()
        End If
        If txtOutput.Text = vbNullString And txtInput.Text <> vbNullString Then
            AnalyseExpr()
        End If

    End Sub
End Class
