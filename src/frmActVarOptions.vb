' Lets the user edit an ordered list of value/option pairs held in two parallel list boxes, where
' the same index in both lists describes one pair. The caller assigns Options as a string such as
' "v1:o1|v2:o2", RefreshView rebuilds both lists from it, and reading Options joins the current
' items back into the same format. The flag mblnDrivs gates the selection and check-box handlers,
' so list changes made by code do not re-enter them. OK and Cancel only record ResOK and hide the
' form, so its properties stay readable afterwards.
Option Compare Text

Friend Class frmActVarOptions
	Inherits System.Windows.Forms.Form
	
    Private mblnDocRefType As Boolean
    Private mblnUseOpts As Boolean
    Private mstrOptions As String
    Private mlngLastIdx As Long
    Private mblnResOK As Boolean
    ''' <summary>
    ''' Handler gate: False until Load finishes, and cleared while a handler or RefreshView changes
    ''' list selections, so a mirrored change is ignored.
    ''' </summary>
    Private mblnDrivs As Boolean = False
	
	Private Function CheckEditedValues() As Boolean
		
		Dim blnResOK As Boolean
		
        txtValue.Text = RpTransfer.rpU.ConvertToQName(txtValue.Text, True, False, True, False, 0, False)
		
		' On empty input the function returns the default False after the message, so no item is
		' added.
		If txtValue.Text = "" Or txtOption.Text = "" Then
            MsgBox(RpTransfer.rpLang("frmActVarOptions", 1, 1, 1, False, "", False), MsgBoxStyle.OkOnly, RpTransfer.rpData.Caption)
			Exit Function
		End If
		
		' "|" separates pairs and ":" separates value from option in Options, so both are replaced
		' to keep each pair parseable.
		txtOption.Text = Replace(txtOption.Text, "|", "-")
		txtOption.Text = Replace(txtOption.Text, ":", "-")
		txtValue.Text = Replace(txtValue.Text, "|", "-")
		txtValue.Text = Replace(txtValue.Text, ":", "-")
		blnResOK = True
		
		CheckEditedValues = blnResOK		
		
	End Function
	
	Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
		
		If CheckEditedValues() Then
			lstOptions.Items.Add(txtOption.Text)
			lstValues.Items.Add(txtValue.Text)
		End If
		
	End Sub
	
	Private Sub cmdChange_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdChange.Click
		
		If CheckItemSelect() Then
			' Inserting at the index pushes the old item to index+1, which is then removed, so the
			' edited pair replaces it in place in both lists.
			lstOptions.Items.Insert(LastListIndex, txtOption.Text)
			lstValues.Items.Insert(LastListIndex, txtValue.Text)
			lstOptions.Items.RemoveAt(LastListIndex + 1)
			lstValues.Items.RemoveAt(LastListIndex + 1)
			
			lstOptions.SelectedIndex = LastListIndex
			lstValues.SelectedIndex = LastListIndex
		End If
				
	End Sub
	
	Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
  		
		If CheckItemSelect() Then
			' After removal, LastListIndex clamps to the new last item: with 3 items, removing
			' index 2 makes it 1, and an emptied list gives -1, which skips reselection.
			lstOptions.Items.RemoveAt(LastListIndex)
			lstValues.Items.RemoveAt(LastListIndex)
			
			If LastListIndex >= 0 Then
				lstOptions.SelectedIndex = LastListIndex
				lstValues.SelectedIndex = LastListIndex
			End If
		End If
		
	End Sub
	
	Private Sub lstValues_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstValues.SelectedIndexChanged
		
		If Not mblnDrivs Then Exit Sub
		mblnDrivs = False
		
        ' Setting the other list's index fires its handler, which exits because mblnDrivs is False
        ' here.
        lstOptions.SelectedIndex = lstValues.SelectedIndex

		' A cleared selection (-1) keeps the previous index, so the text boxes still show the last
		' chosen pair.
		If lstValues.SelectedIndex >= 0 Then LastListIndex = lstValues.SelectedIndex
		
		If LastListIndex >= 0 Then
			txtOption.Text = lstOptions.Items(LastListIndex)
			txtValue.Text = lstValues.Items(LastListIndex)
		End If
		
		mblnDrivs = True
		
	End Sub
	
	Private Sub lstOptions_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstOptions.SelectedIndexChanged
		
		If Not mblnDrivs Then Exit Sub
		mblnDrivs = False
		
        lstValues.SelectedIndex = lstOptions.SelectedIndex

		If lstOptions.SelectedIndex >= 0 Then LastListIndex = lstOptions.SelectedIndex
		
		If LastListIndex >= 0 Then
			txtOption.Text = lstOptions.Items(LastListIndex)
			txtValue.Text = lstValues.Items(LastListIndex)
		End If
		
		mblnDrivs = True
		
	End Sub
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		' Hide rather than Close keeps the form and its lists alive for the caller to read
		' Options, UseOpts and ResOK.
		mblnResOK = True
		Me.Hide()
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		mblnResOK = False
		Me.Hide()
		
	End Sub
	
	Private Sub chkUseSelect_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkUseSelect.CheckStateChanged
		
		' This exits before Load and during RefreshView, so only user toggles and UseOpts
		' assignments on a loaded form rebuild the view.
		If Not mblnDrivs Then Exit Sub
		
		' Only a toggle by the user keeps the items shown; while hidden, the caller has just assigned Options.
		If Me.Visible Then mstrOptions = Options
		RefreshView()
		
	End Sub
	
	Private Property LastListIndex() As Long
		Get
			
            ' The stored index is clamped against both lists' counts, so after removals it points
            ' at the last remaining item, or -1 when empty.
            If lstOptions.Items.Count <= mlngLastIdx Then mlngLastIdx = lstOptions.Items.Count - 1
            If lstValues.Items.Count <= mlngLastIdx Then mlngLastIdx = lstValues.Items.Count - 1

            LastListIndex = mlngLastIdx
			
		End Get
		Set(ByVal Value As Long)
			mlngLastIdx = Value
		End Set
	End Property
	
	Public Property Options() As String
		Get
			
			Dim i As Short
			
			Options = ""
			
			' Pairs are written value first, then option: values "a","b" with options "x","y" give
			' "a:x|b:y".
			For i = 0 To lstValues.Items.Count - 1
                Options = Options & IIf(i > 0, "|", "") & lstValues.Items.Item(i) & ":" & lstOptions.Items.Item(i)
			Next i
			
		End Get
		Set(ByVal Value As String)
			' Only stores the string; the lists show it at the next RefreshView, run by Load or a
			' check-state change.
			mstrOptions = Value
		End Set
	End Property
	
	Public Property UseOpts() As Boolean
		Get
			' CheckState converts to Boolean, so both Checked and Indeterminate read as True;
			' mblnUseOpts is not consulted.
			UseOpts = (chkUseSelect.CheckState)
		End Get
		Set(ByVal Value As Boolean)
			mblnUseOpts = Value
            ' On a loaded form this fires CheckStateChanged when the state actually changes, which
            ' rebuilds the lists from the stored Options.
            chkUseSelect.CheckState = IIf(Value, 1, 0)
        End Set
	End Property
	
	Public ReadOnly Property ResOK() As Boolean
		Get
			ResOK = mblnResOK
		End Get
	End Property
	
	Public Property DocRefType() As Boolean
		Get
			DocRefType = mblnDocRefType
		End Get
		Set(ByVal Value As Boolean)
			mblnDocRefType = Value
		End Set
	End Property
	
	Private Function CheckItemSelect() As Boolean
		
		CheckItemSelect = False
		
        ' Both lists must have a selection; the extra text is appended only when there are no
        ' items at all.
        If lstOptions.SelectedIndex >= 0 And lstValues.SelectedIndex >= 0 Then
            CheckItemSelect = True
        Else
            MsgBox(RpTransfer.rpLang("frmActVarOptions", 1, 2, 1, False, "", False) & IIf(lstValues.Items.Count = 0, RpTransfer.rpLang("frmActVarOptions", 1, 2, 2, False, "", False), ""), MsgBoxStyle.OkOnly, RpTransfer.rpData.Caption)
        End If
		
	End Function
	
    Private Sub RefreshView()

        Dim pom() As String
        Dim i As Short
        Dim lngPos As Short
		Dim blnOldStav As Boolean
		
		' The previous flag is restored at the end, so a caller's cleared flag stays cleared.
		blnOldStav = mblnDrivs
		mblnDrivs = False
		
        ' These captions replace the ones set in Load, because Load calls this method afterwards.
        If mblnDocRefType Then
            chkUseSelect.Text = RpTransfer.rpLang("frmActVarOptions", 1, 3, 1, False, "", False)
            lblMain.Text = RpTransfer.rpLang("frmActVarOptions", 1, 4, 1, False, "", False)
            Me.Text = RpTransfer.rpLang("frmActVarOptions", 1, 5, 1, False, "", False)
        Else
            chkUseSelect.Text = RpTransfer.rpLang("frmActVarOptions", 1, 6, 1, False, "", False)
            lblMain.Text = RpTransfer.rpLang("frmActVarOptions", 1, 7, 1, False, "", False)
            Me.Text = RpTransfer.rpLang("frmActVarOptions", 1, 8, 1, False, "", False)
        End If

		lngPos = lstValues.SelectedIndex
		
        lstOptions.Items.Clear()
		lstValues.Items.Clear()
		
		' The lists are rebuilt from mstrOptions, not from the items shown now.
		If mstrOptions <> "" Then
			pom = Split(mstrOptions, "|")
			For i = 0 To UBound(pom)
                lstValues.Items.Add(Split(pom(i), ":")(0))
				' Appending ":" guarantees a second element: "abc" gives value "abc" and option
				' "", while "a:b:c" gives value "a" and option "b".
				lstOptions.Items.Add(Split(pom(i) & ":", ":")(1))
			Next i
		End If
		
		' A previous index of -1 also passes and sets no selection; since handlers are gated, the
		' text boxes are not refilled here.
		If lngPos < lstValues.Items.Count Then
            lstOptions.SelectedIndex = lngPos
			lstValues.SelectedIndex = lngPos
		End If
		
		If UseOpts Or mblnDocRefType Then
			txtOption.Enabled = True
			txtValue.Enabled = True
			cmdChange.Visible = True
			cmdAdd.Visible = True
			lstOptions.Enabled = True
			lstValues.Enabled = True
		Else
			txtOption.Enabled = False
			txtValue.Enabled = False
			cmdChange.Visible = False
			cmdAdd.Visible = False
			lstOptions.Enabled = False
			lstValues.Enabled = False
		End If
		
		mblnDrivs = blnOldStav
		
	End Sub
	
    Private Sub frmActVarOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        cmdRemove.Text = RpTransfer.rpLang("frmActVarOptions", 51, 1, 1, False, "", False)
        cmdChange.Text = RpTransfer.rpLang("frmActVarOptions", 51, 2, 1, False, "", False)
        cmdAdd.Text = RpTransfer.rpLang("frmActVarOptions", 51, 3, 1, False, "", False)
        cmdOK.Text = RpTransfer.rpLang("frmActVarOptions", 51, 4, 1, False, "", False)
        cmdCancel.Text = RpTransfer.rpLang("frmActVarOptions", 51, 5, 1, False, "", False)
        chkUseSelect.Text = RpTransfer.rpLang("frmActVarOptions", 51, 6, 1, False, "", False)
        Label3.Text = RpTransfer.rpLang("frmActVarOptions", 51, 7, 1, False, "", False)
        Label2.Text = RpTransfer.rpLang("frmActVarOptions", 51, 8, 1, False, "", False)
        lblMain.Text = RpTransfer.rpLang("frmActVarOptions", 51, 9, 1, False, "", False)
        Me.Text = RpTransfer.rpLang("frmActVarOptions", 51, 10, 1, False, "", False)

        mblnDrivs = True
        RefreshView()
        ' ResOK starts False, so a form closed without OK reads as cancelled.
        mblnResOK = False
    End Sub
End Class
