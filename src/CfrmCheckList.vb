' Drives the wizard's check-list page. It takes the label, button and CheckedListBox controls of
' the shared wizard form, lays them out, and handles named control events that arrive through
' DriverOn. Starting hides the wizard's navigation, runs the main step's StartDoing, then restores
' navigation and reports any error the step left in its RpError. Interruption and error reporting
' reach the rest of the wizard through the shared rpFrmLdr.WizardStopEvent flag.
Option Compare Text
Class CfrmCheckList
 Implements _CfrmCLASS
 Private lblHead As System.Windows.Forms.Label
 Private cmdStartButton As System.Windows.Forms.Button
 Private cmdInteruptButton As System.Windows.Forms.Button
 Private lstCheckList As System.Windows.Forms.CheckedListBox
 Private lblFoot As System.Windows.Forms.Label
 Private mobjMainStep As _CMainCLASS
 'variables to handle combobox selection problem
 Private mblnComboSelRefSet As Boolean
 Private mobjComboSelSource As MSXML2.IXMLDOMNode
 ''' <summary>
 ''' The fields point to the wizard form's own controls, so every change made here shows on that
 ''' shared form.
 ''' </summary>
 Private Sub Class_Initialize_Renamed()
  With rpFrmLdr.Wizard
   'Doing form controls
   lblHead = .Label1
   cmdStartButton = .cmdStartDoing
   cmdInteruptButton = .cmdInterupt
   lstCheckList = .CheckList1
   lblFoot = .Label2
  End With
  ClearTexts()
 End Sub
 Public Sub New()
  MyBase.New()
  Class_Initialize_Renamed()
 End Sub
 Private Sub ClearTexts()
  With rpFrmLdr.Wizard
   lblHead.Text = ""
   lstCheckList.Items.Clear()
  End With
 End Sub
 Public Sub ClearCheckList()
  lstCheckList.Items.Clear()
 End Sub
 ''' <summary>
 ''' Every coordinate is a design value scaled by rpData.PanelIndexW10; with a factor of 2 the
 ''' header lands at top 94, left 396. The start button stays hidden until StartButtonLabel is given
 ''' non-empty text.
 ''' </summary>
 Public Sub Create() Implements _CfrmCLASS.Create
  rpFrmLdr.Wizard.ClearUpControls()
  ClearTexts()
  rpFrmLdr.Wizard.TypeOfForm = "doing"
  'Header Text
  With lblHead
   .Top = 47 * rpData.PanelIndexW10
   .Left = 198 * rpData.PanelIndexW10
   .Height = 40 * rpData.PanelIndexW10
   .Width = 460 * rpData.PanelIndexW10
   .Visible = True
   .Refresh()
  End With
  'Interupt Doing Button
  With cmdInteruptButton
   .Top = 352 * rpData.PanelIndexW10
   .Left = 220 * rpData.PanelIndexW10
   .Visible = False
   .Refresh()
  End With
  'ListBox
  With lstCheckList
   .Top = 93 * rpData.PanelIndexW10
   .Left = 198 * rpData.PanelIndexW10
   .Height = 160 * rpData.PanelIndexW10
   .Width = 460 * rpData.PanelIndexW10
   .Visible = True
   .Refresh()
  End With
  'Start Doing Button
  With cmdStartButton
   .Top = 260 * rpData.PanelIndexW10
   .Left = 198 * rpData.PanelIndexW10
   .Visible = False
   .Refresh()
  End With
  'Footer
  With lblFoot
   .Top = 290 * rpData.PanelIndexW10
   .Left = 198 * rpData.PanelIndexW10
   .Height = 41 * rpData.PanelIndexW10
   .Width = 460 * rpData.PanelIndexW10
   .Visible = True
   .Refresh()
  End With
  ' DoEvents lets the form repaint the moved controls before the method returns.
  cmdStartButton.Focus()
  System.Windows.Forms.Application.DoEvents()
 End Sub
 Private Sub Destroy() Implements _CfrmCLASS.Destroy
 End Sub
 Private Sub DriverOn(ByVal strCommandName As String, ByVal strEventName As String) Implements _CfrmCLASS.DriverOn
  If strCommandName = "StartButton" And strEventName = "Click" Then
   StartDoing()
  End If
  If strCommandName = "InteruptButton" And strEventName = "Click" Then
   InteruptDoing()
  End If
  ' Changing or clicking the list stops a run just as the interrupt button does. Each test is
  ' separate, and Option Compare Text makes the names case-insensitive.
  If strCommandName = "CheckList1" And strEventName = "Changed" Then
   InteruptDoing()
  End If
  If strCommandName = "CheckList1" And strEventName = "Click" Then
   InteruptDoing()
  End If
 End Sub
 Private Sub StartDoing()
  Dim blnVisibilityPrevious As Boolean
  Dim blnVisibilityNext As Boolean
  ' The visibility of Previous and Next is saved so it can be restored when the step returns.
  ' Close is always shown afterwards, whatever its state was before.
  blnVisibilityPrevious = rpFrmLdr.Wizard.cmdPrevious.Visible
  blnVisibilityNext = rpFrmLdr.Wizard.cmdNext.Visible
  If lstCheckList.Items.Count > 0 Then lstCheckList.Items.Clear()
  rpFrmLdr.WizardStopEvent = False
  rpFrmLdr.Wizard.cmdPrevious.Visible = False
  rpFrmLdr.Wizard.cmdNext.Visible = False
  rpFrmLdr.Wizard.cmdClose.Visible = False
  cmdInteruptButton.Visible = True
  cmdStartButton.Visible = False
  ' The call returns only when the step has finished; after that the buttons are restored and the
  ' step's error is examined.
  mobjMainStep.StartDoing()
  rpFrmLdr.Wizard.cmdPrevious.Visible = blnVisibilityPrevious
  rpFrmLdr.Wizard.cmdPrevious.Visible = blnVisibilityPrevious
  rpFrmLdr.Wizard.cmdNext.Visible = blnVisibilityNext
  rpFrmLdr.Wizard.cmdNext.Visible = blnVisibilityNext

  rpFrmLdr.Wizard.cmdClose.Visible = True
  cmdInteruptButton.Visible = False
  cmdStartButton.Visible = True
  ReadPossibleError(mobjMainStep.RpError)
 End Sub
 Private Sub InteruptDoing()
  With rpFrmLdr.Wizard
   .cmdClose.Visible = True
   .cmdNext.Visible = True
   .cmdPrevious.Visible = True
   .cmdInterupt.Visible = False
  End With
  rpFrmLdr.WizardStopEvent = True
 End Sub
 ''' <summary>
 ''' A negative number is reset to 0 and not reported. A positive one is logged, shown in the modal
 ''' error view, and then handed to a new CError, which clears the passed object. The stop flag is
 ''' lowered in every case.
 ''' </summary>
 Private Sub ReadPossibleError(ByRef objError As CError)
  Dim objRpError As CError
  If objError.Number < 0 Then
   objError.Number = 0
  ElseIf objError.Number Then
   objError.Save()
   With rpFrmLdr.ErrorView
    .Text = rpData.Caption & rpLang("CfrmCheckList", 1, 1, 1, False, "", False)
    .Descr = objError.Description
    .Class_Renamed = objError.ClassName
    .Procd = objError.ProcedureName
    .Numb = objError.Number
    .Ref = objError.Reference
    .lblStopReasonAtt.Visible = Not rpSettings.AppSettings.StopOnErrCumulation
    If Not .Visible Then .ShowDialog()
    ' A non-empty RefToShow on the error view makes the main form show that reference.
    If Not .RefToShow = "" Then frmMain.ShowXdsDsgRef(.RefToShow)
   End With
   objRpError = New CError
   objRpError.AdoptContent(objError)
  End If
  rpFrmLdr.WizardStopEvent = False
 End Sub
 ''' <summary>
 ''' Selects the new last item so it is in view, and checks it when blnChecked is set.
 ''' </summary>
 Public Sub AddItem(ByRef strItemText As String, Optional ByVal blnChecked As Boolean = False)
  lstCheckList.Items.Add(strItemText)
  lstCheckList.SelectedIndex = lstCheckList.Items.Count - 1
  If blnChecked And lstCheckList.SelectedIndex >= 0 Then lstCheckList.SetItemChecked(lstCheckList.SelectedIndex, True)
  lstCheckList.Refresh()
 End Sub
 Public Sub SetItem(ByRef intItemIndex As Short, Optional ByVal blnChecked As Boolean = False)
  ' Any exception, such as an index outside the list, is swallowed and the list stays as it was.
  Try
   lstCheckList.SetItemChecked(intItemIndex, blnChecked)
  Catch ex As Exception
  End Try
 End Sub
 Public Property HeadText() As String
  Get
   HeadText = lblHead.Text
  End Get
  Set(ByVal Value As String)
   lblHead.Text = Value
  End Set
 End Property
 Public Property FootText() As String
  Get
   FootText = lblFoot.Text
  End Get
  Set(ByVal Value As String)
   lblFoot.Text = Value
  End Set
 End Property
 Public Property StartButtonLabel() As String
  Get
   ' Reading returns the localized text from rpLang, not the button's current text. Setting shows
   ' the button only for non-empty text.
   StartButtonLabel = rpLang("CfrmCheckList", 1, 2, 1, False, "", False)
  End Get
  Set(ByVal Value As String)
   cmdStartButton.Text = Value
   cmdStartButton.Visible = Not Value = ""
  End Set
 End Property
 Public ReadOnly Property CheckList() As System.Windows.Forms.CheckedListBox
  Get
   CheckList = lstCheckList
  End Get
 End Property
End Class
