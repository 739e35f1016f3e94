' Drives the wizard's progress page. It shares the header, footer, start button and interrupt
' button of the wizard form, adds a ListBox of result lines, lays them out, and reacts to start
' and interrupt clicks that arrive through DriverOn. SetDoingConnection must supply the main step
' before a start, because StartDoing calls that step's StartDoing and then reads its RpError.
' Progress lines are added through AddDoneItem and the ChangeLast methods, and each of these also
' writes a line to the text protocol when DoProtocol is on.
Option Compare Text
Class CfrmDoing
 Implements _CfrmCLASS
 Private lblHead As System.Windows.Forms.Label
 Private cmdStartButton As System.Windows.Forms.Button
 Private cmdInteruptButton As System.Windows.Forms.Button
 Private mblnBlockWayBackOnStartDoing As Boolean
 Private lstResultList As System.Windows.Forms.ListBox
 ''' <summary>
 ''' Created with the page and replaceable through ProtocolObj; lines are written to it only while
 ''' mblnDoProtoc is True.
 ''' </summary>
 Private mobjProtocol As New CDatTxtProtocol
 Private mblnDoProtoc As Boolean
 Private lblFoot As System.Windows.Forms.Label
 Private mobjMainStep As _CMainCLASS
 Private Sub Class_Initialize_Renamed()
  With rpFrmLdr.Wizard
   'Doing form controls
   lblHead = .Label1
   cmdStartButton = .cmdStartDoing
   cmdInteruptButton = .cmdInterupt
   lstResultList = .List3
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
   lstResultList.Items.Clear()
  End With
 End Sub
 Public Sub ClearResultList()
  lstResultList.Items.Clear()
 End Sub
 ''' <summary>
 ''' The start button is shown at once and sits above the list; with a scale factor of 2 the list
 ''' top is 240.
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
  'Start Doing Button
  With cmdStartButton
   .Top = 93 * rpData.PanelIndexW10
   .Left = 198 * rpData.PanelIndexW10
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
  With lstResultList
   .Top = 120 * rpData.PanelIndexW10
   .Left = 198 * rpData.PanelIndexW10
   .Height = 160 * rpData.PanelIndexW10
   .Width = 460 * rpData.PanelIndexW10
   .Visible = True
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
  cmdStartButton.Focus()
  System.Windows.Forms.Application.DoEvents()
 End Sub
 Private Sub Destroy() Implements _CfrmCLASS.Destroy
 End Sub
 ''' <summary>
 ''' Only start and interrupt clicks are handled, and under Option Compare Text the names are
 ''' compared case-insensitively.
 ''' </summary>
 Private Sub DriverOn(ByVal strCommandName As String, ByVal strEventName As String) Implements _CfrmCLASS.DriverOn
  If strCommandName = "StartButton" And strEventName = "Click" Then
   StartDoing()
  End If
  If strCommandName = "InteruptButton" And strEventName = "Click" Then
   InteruptDoing()
  End If
 End Sub
 Private Sub StartDoing()
  Dim blnVisibilityPrevious As Boolean
  Dim blnVisibilityNext As Boolean

  ' The visibility of Previous and Next is saved so the run can hide them and then restore the
  ' same state. Close is shown afterwards in every case.
  blnVisibilityPrevious = rpFrmLdr.Wizard.cmdPrevious.Visible
  blnVisibilityNext = rpFrmLdr.Wizard.cmdNext.Visible
  If lstResultList.Items.Count > 0 Then lstResultList.Items.Clear()
  rpFrmLdr.WizardStopEvent = False
  rpFrmLdr.Wizard.cmdPrevious.Visible = False
  rpFrmLdr.Wizard.cmdNext.Visible = False
  rpFrmLdr.Wizard.cmdClose.Visible = False
  cmdInteruptButton.Visible = True
  cmdStartButton.Visible = False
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

 ''' <summary>
 ''' Shows every navigation button and raises the shared stop flag. StartDoing lowers the flag
 ''' before a run, and ReadPossibleError lowers it after one.
 ''' </summary>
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
 ''' Only a positive number is logged and shown; a negative one is just reset to 0. Adoption by a
 ''' new CError clears the passed object, so it reads number 0 afterwards.
 ''' </summary>
 Private Sub ReadPossibleError(ByRef objError As CError)
  Dim objRpError As CError
  If objError.Number < 0 Then
   objError.Number = 0
  ElseIf objError.Number Then
   objError.Save()
   With rpFrmLdr.ErrorView
    .Text = rpData.Caption & rpLang("CfrmDoing", 1, 1, 1, False, "", False)
    .Descr = objError.Description
    .Class_Renamed = objError.ClassName
    .Procd = objError.ProcedureName
    .Numb = objError.Number
    .Ref = objError.Reference
    .lblStopReasonAtt.Visible = Not rpSettings.AppSettings.StopOnErrCumulation
    If Not .Visible Then .ShowDialog()
    If Not .RefToShow = "" Then frmMain.ShowXdsDsgRef(.RefToShow)
   End With
   objRpError = New CError
   objRpError.AdoptContent(objError)
  End If
  rpFrmLdr.WizardStopEvent = False
 End Sub
 ''' <summary>
 ''' Selecting the last item keeps the newest line scrolled into view.
 ''' </summary>
 Public Sub AddDoneItem(ByRef strItemText As String)
  lstResultList.Items.Add(strItemText)
  lstResultList.SelectedIndex = lstResultList.Items.Count - 1
  lstResultList.Refresh()
  If mblnDoProtoc Then
   mobjProtocol.AddLine(strItemText, False, "")
  End If
 End Sub
 ''' <summary>
 ''' Does nothing when the list is empty. The protocol receives the new text as an extra line, so
 ''' the replaced text stays in the protocol.
 ''' </summary>
 Public Sub ChangeLastItem(ByRef strChangedItemText As String)
  If lstResultList.Items.Count < 1 Then Exit Sub
  lstResultList.Items.RemoveAt(lstResultList.Items.Count - 1)
  lstResultList.Items.Add(strChangedItemText)
  lstResultList.SelectedIndex = lstResultList.Items.Count - 1
  lstResultList.Refresh()
  If mblnDoProtoc Then
   mobjProtocol.AddLine(strChangedItemText, False, "")
  End If
 End Sub
 ''' <summary>
 ''' Needs at least two items. With A, B, C, removing index 1 leaves A, C, and inserting at Count -
 ''' 1 = 1 gives A, X, C, so the last line stays last. The selection is not moved.
 ''' </summary>
 Public Sub ChangeLastButOneItem(ByRef strChangedItemText As String)
  If lstResultList.Items.Count < 2 Then Exit Sub
  lstResultList.Items.RemoveAt(lstResultList.Items.Count - 2)
  lstResultList.Items.Insert(lstResultList.Items.Count - 1, strChangedItemText)
  lstResultList.Refresh()
  If mblnDoProtoc Then
   mobjProtocol.AddLine(strChangedItemText, False, "")
  End If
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
   StartButtonLabel = rpLang("CfrmDoing", 1, 2, 1, False, "", False)
  End Get
  Set(ByVal Value As String)
   cmdStartButton.Text = Value
  End Set
 End Property
 Public ReadOnly Property ResultList() As System.Windows.Forms.ListBox
  Get
   ResultList = lstResultList
  End Get
 End Property
 Public ReadOnly Property DoingObject() As _CMainCLASS
  Get
   DoingObject = mobjMainStep
  End Get
 End Property
 Public Property BlockWayBackOnStartDoing() As Boolean
  Get
   BlockWayBackOnStartDoing = mblnBlockWayBackOnStartDoing
  End Get
  Set(ByVal Value As Boolean)
   mblnBlockWayBackOnStartDoing = Value
  End Set
 End Property
 Public Property DoProtocol() As Boolean
  Get
   DoProtocol = mblnDoProtoc
  End Get
  Set(ByVal Value As Boolean)
   mblnDoProtoc = Value
  End Set
 End Property
 Public Property ProtocolObj() As CDatTxtProtocol
  Get
   ProtocolObj = mobjProtocol
  End Get
  Set(ByVal Value As CDatTxtProtocol)
   mobjProtocol = Value
  End Set
 End Property
 ''' <summary>
 ''' Must be called before a start click, since StartDoing and the error check both go through this
 ''' object.
 ''' </summary>
 Public Sub SetDoingConnection(ByRef objMain As _CMainCLASS)
  mobjMainStep = objMain
 End Sub
End Class
