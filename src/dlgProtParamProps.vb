' A modal dialog for editing a parameter's name, description, data type, initial value and
' required flag, which the caller sets through the properties before showing it and reads back
' after OK. On OK, ParamValidation shows a message for the problem that ParametrPropInvalidReason
' reports. The Closing handler checks that reason again and cancels the close while it is not
' empty, so the form stays open until the input is valid. Option Compare Text makes every string
' comparison here case-insensitive, including the data type names.
Option Compare Text

Imports System.ComponentModel

Public Class dlgProtParamProps

  Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
    Me.DialogResult = DialogResult.OK
    ' Setting DialogResult on a modal form already starts the close, so the Closing handler is
    ' what keeps the form open after a failed check.
    If Not ParamValidation() Then Exit Sub
    Me.Close()
  End Sub

  Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
    Me.DialogResult = DialogResult.Cancel
    Me.Close()
  End Sub

  Private Sub dlgProtParamProps_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing

    ' The reason is worked out again here, so Cancel or input fixed before closing is never
    ' blocked.
    If Me.DialogResult = DialogResult.OK And ParametrPropInvalidReason<>"" Then
      e.Cancel = True
    End If


  End Sub

  Private Function ParamValidation() As Boolean
    ParamValidation = False

    ' Each failing case exits with False; an empty reason falls to Case Else and returns True.
    Select Case ParametrPropInvalidReason
      Case "qname"
        MsgBox("Název parametru není platný, musí obsahovat pouze znaky angl. abecedy, číslice, podtržítka a pomlčky.", vbOKOnly, rpData.Caption) : Exit Function
      Case "dtype"
        MsgBox("Není zvolen datový typ v seznamu datových typů.", vbOKOnly, rpData.Caption) : Exit Function
      Case "initval"
        MsgBox("Neplatná výchozí hodnota s ohledem na datový typ.", vbOKOnly, rpData.Caption) : Exit Function
      Case Else
    End Select

    ParamValidation = True
  End Function

  Public Property ParamName() As String
    Get
      ParamName = Me.txtName.Text
    End Get
    Set(ByVal Value As String)
      Me.txtName.Text = Value
    End Set
  End Property

  Public Property ParamDescr() As String
    Get
      ParamDescr = Me.txtDescr.Text
    End Get
    Set(ByVal Value As String)
      Me.txtDescr.Text = Value
    End Set
  End Property

  Public Property ParamDataType() As String
    Get
      ' The list order must match these indexes; no selection (-1) gives "", which the check
      ' reports as "dtype".
      Select Case Me.lstTypes.SelectedIndex
        Case 0
          ParamDataType = "string"
        Case 1
          ParamDataType = "number"
        Case 2
          ParamDataType = "boolean"
        Case 3
          ParamDataType = "datetime"
        Case 4
          ParamDataType = "date"
        Case 5
          ParamDataType = "time"
        Case Else
          ParamDataType = ""
      End Select
    End Get

    Set(ByVal Value As String)
      ' Any unknown name clears the selection; with text comparison, "Number" still selects index
      ' 1.
      Select Case Value
        Case "string"
          Me.lstTypes.SelectedIndex = 0
        Case "number"
          Me.lstTypes.SelectedIndex = 1
        Case "boolean"
          Me.lstTypes.SelectedIndex = 2
        Case "datetime"
          Me.lstTypes.SelectedIndex = 3
        Case "date"
          Me.lstTypes.SelectedIndex = 4
        Case "time"
          Me.lstTypes.SelectedIndex = 5
        Case Else
          Me.lstTypes.SelectedIndex = -1
      End Select
    End Set
  End Property

  Public Property ParamInit() As String
    Get
      ParamInit = Me.txtInit.Text
    End Get
    
    Set
      Me.txtInit.Text = Value
    End Set
  End Property

  Public Property ParamRequired() As Boolean
    Get
      ParamRequired = Me.chkRequired.Checked
    End Get

    Set(ByVal Value As Boolean)
      Me.chkRequired.Checked = Value
    End Set
  End Property

  Public ReadOnly Property ParametrPropInvalidReason() As String
    Get
      ' The checks run in order and only the first failure is reported, so a bad name with no type
      ' gives "qname".
      If Not rpU.IsItValidQName(ParamName, False, False, True) Then ParametrPropInvalidReason = "qname" : Exit Property

      If ParamDataType = "" Then ParametrPropInvalidReason = "dtype" : Exit Property

      ' Only number and boolean values are test-converted; for example, "abc" as a number makes
      ' CDec throw and gives "initval". Date and time values pass unchecked.
      If ParamInit <> "" And ParamDataType <> "string" Then
        Try
          Select Case ParamDataType
            Case "number" : Dim cislo As String = CDec(ParamInit)
            Case "boolean" : Dim bool As String = CBool(ParamInit)
            Case Else
          End Select
        Catch ex As Exception
          ParametrPropInvalidReason = "initval"
          Exit Property

        End Try
      End If

      ParametrPropInvalidReason = ""

    End Get
  End Property


End Class
