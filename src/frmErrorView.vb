' Displays an error's description, class, procedure, number and reference in a dialog and reports
' whether the user chose to open the reference. The caller fills the write-only properties before
' the form loads, because Load copies them into the controls only once. Load first fetches
' captions from RpTransfer.rpLang and then fills the error fields. After the form closes, the
' caller reads RefToShow.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class frmErrorView
	Inherits System.Windows.Forms.Form
	
	
	''' <summary>
	''' Non-empty only after cmdOpenRef is clicked, when it holds the reference that the caller
	''' should open.
	''' </summary>
	Private mstrRefToShow As String
	Private mstrDescr, mstrClass, mstrProcd, mstrNumb, mstrRef As String
	
	Private Sub cmClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmClose.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub cmdOpenRef_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOpenRef.Click
		
		' The reference is saved before closing, so the caller can tell this path apart from a
		' plain close through cmClose.
		mstrRefToShow = mstrRef
		cmClose_Click(cmClose, New System.EventArgs())
		
	End Sub
	
	Private Sub frmErrorView_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		ToolTip1.SetToolTip(cmdOpenRef, RpTransfer.rpLang("frmErrorView", 51, 1, 1, False, "", False))
		
		cmClose.Text = RpTransfer.rpLang("frmErrorView", 51, 2, 1, False, "", False)
		lbl4.Text = RpTransfer.rpLang("frmErrorView", 51, 3, 1, False, "", False)
		lblNumber.Text = RpTransfer.rpLang("frmErrorView", 51, 4, 1, False, "", False)
		lbl3.Text = RpTransfer.rpLang("frmErrorView", 51, 5, 1, False, "", False)
		lblProcedure.Text = RpTransfer.rpLang("frmErrorView", 51, 6, 1, False, "", False)
		lbl2.Text = RpTransfer.rpLang("frmErrorView", 51, 7, 1, False, "", False)
		lblClass.Text = RpTransfer.rpLang("frmErrorView", 51, 8, 1, False, "", False)
		lbl1.Text = RpTransfer.rpLang("frmErrorView", 51, 9, 1, False, "", False)
		Label1.Text = RpTransfer.rpLang("frmErrorView", 51, 10, 1, False, "", False)
		
		Me.Text = RpTransfer.rpLang("frmErrorView", 51, 11, 1, False, "", False)
		
		txtError.Text = mstrDescr
		lblClass.Text = mstrClass
		lblProcedure.Text = mstrProcd
		lblNumber.Text = mstrNumb
		
		txtRef.Text = mstrRef
		' With an empty reference the button is hidden, so RefToShow can never return a non-empty
		' value in that case.
		If mstrRef = "" Then
			cmdOpenRef.Visible = False
		Else
			cmdOpenRef.Visible = True
		End If
		
		' Cleared on load so that closing by any other path leaves RefToShow empty.
		mstrRefToShow = ""
		' Leaves the description with nothing selected.
		txtError.SelectionStart = 0
		txtError.SelectionLength = 0
		
	End Sub
	
	''' <summary>
	''' Each setter only stores its value, so a value set after Load has run never reaches the
	''' display.
	''' </summary>
	Public WriteOnly Property Descr() As String
		Set(ByVal Value As String)
			mstrDescr = Value
		End Set
	End Property
	
	Public WriteOnly Property Class_Renamed() As String
		Set(ByVal Value As String)
			mstrClass = Value
		End Set
	End Property
	
	Public WriteOnly Property Procd() As String
		Set(ByVal Value As String)
			mstrProcd = Value
		End Set
	End Property
	
	Public WriteOnly Property Numb() As String
		Set(ByVal Value As String)
			mstrNumb = Value
		End Set
	End Property
	
	Public WriteOnly Property Ref() As String
		Set(ByVal Value As String)
			mstrRef = Value
		End Set
	End Property
	
	Public ReadOnly Property RefToShow() As String
		Get
			RefToShow = mstrRefToShow
		End Get
	End Property
End Class
