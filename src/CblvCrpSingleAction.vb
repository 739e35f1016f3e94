' Wraps one XDS action element and exposes its attributes as read-only properties. SetContent must
' be called first, because until then every string property returns "" and PublicAction returns
' False. Icon passes the attribute through rXdU.IconName and falls back to "action.png". Match and
' MatchId depend on the parent element: under a "cba" parent, Match stays empty and MatchId comes
' from the grandparent's "id" child text. Otherwise they come from the parent's segment reference
' and its id attribute.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports MSXML2


Friend Class CblvCrpSingleAction
	
	'''Indicates if instance has been initialized before access
	Private mblnWasSet As Boolean
	
	'''RpError
	Private mobjError As CError
	
	'''XDS instance <action>
	Private mobjActionElement As MSXML2.IXMLDOMElement
	
	Public Sub New()
		mobjError = New CError
	End Sub
	
	''''''' SetContent [ByRef] objSegmentElement as IXMLDOMElement
	''''''' ___________________________________________________________
	''''''' Purpose :   Set and parse source XDS branch
	''''''' ___________________________________________________________
	''''''' Input   :   [ByRef] objSegmentElement as IXMLDOMElement
	'''''''             Source XDS branch to be configured
	''''''' Output  :   None
	''''''' _________________________________________________________________________
	Public Sub SetContent(ByRef objSegmentElement As IXMLDOMElement)
		
		' Properties read this element on each access rather than caching values, so they reflect
		' its attributes at read time.
		mobjActionElement = objSegmentElement
		mblnWasSet = True
		
	End Sub
	
	'''''Gets properties of XDS action
	Public ReadOnly Property Arguments() As String
		Get
			Dim strReturn As String
			strReturn = ""
			If mblnWasSet Then
				strReturn = rpU.GetAttribute(mobjActionElement, "arguments")
			End If
			Arguments = strReturn
		End Get
	End Property
	Public ReadOnly Property Label() As String
		Get
			Dim strReturn As String
			strReturn = ""
			If mblnWasSet Then
				strReturn = rpU.GetAttribute(mobjActionElement, "label")
			End If
			Label = strReturn
		End Get
	End Property
	Public ReadOnly Property FileName() As String
		Get
			Dim strReturn As String
			strReturn = ""
			If mblnWasSet Then
				strReturn = rpU.GetAttribute(mobjActionElement, "file-name")
			End If
			FileName = strReturn
		End Get
	End Property
	Public ReadOnly Property Descr() As String
		Get
			Dim strReturn As String
			strReturn = ""
			If mblnWasSet Then
				strReturn = rpU.GetAttribute(mobjActionElement, "descr")
			End If
			Descr = strReturn
		End Get
	End Property
	Public ReadOnly Property Icon() As String
		Get
			Dim strReturn As String
			strReturn = ""
			
			' Set default icon, in case missing or otherwise undefined in definition
			strReturn = ""
			If mblnWasSet Then
				' An empty or unrecognised icon name falls through to the default below.
				strReturn = rXdU.IconName(rpU.GetAttribute(mobjActionElement, "icon"))
			End If
			
			' This default also applies before SetContent, so Icon is never empty.
			If strReturn = "" Then
				strReturn = "action.png"
			End If
			
			Icon = strReturn
		End Get
	End Property
	Public ReadOnly Property SecrecyLev() As String
		Get
			Dim strReturn As String
			strReturn = ""
			If mblnWasSet Then
				strReturn = rpU.GetAttribute(mobjActionElement, "secrecy-lev")
			End If
			SecrecyLev = strReturn
		End Get
	End Property
	Public ReadOnly Property Section() As String
		Get
			Dim strReturn As String
			strReturn = ""
			If mblnWasSet Then
				strReturn = rpU.GetAttribute(mobjActionElement, "section")
			End If
			Section = strReturn
		End Get
	End Property
	Public ReadOnly Property Match() As String
		Get
			Dim strReturn As String
			strReturn = ""
			If mblnWasSet Then
				' An action under "cba" has no segment to match, so Match stays "".
				If mobjActionElement.parentNode.nodeName <> "cba" Then
					strReturn = rXdU.GetSegmentReferenceInDocument(mobjActionElement.parentNode)
				End If
			End If
			Match = strReturn
		End Get
	End Property
	Public ReadOnly Property MatchId() As String
		Get
			Dim strReturn As String
			strReturn = ""
			If mblnWasSet Then
				' A "cba" parent has no usable id itself, so the id is taken from the text of the
				' grandparent's "id" child element instead of an attribute.
				If mobjActionElement.parentNode.nodeName = "cba" Then
					strReturn = rpU.GetChildNdText(mobjActionElement.parentNode.parentNode, "id")
				Else
					strReturn = rpU.GetAttribute(mobjActionElement.parentNode, "id")
				End If
			End If
			MatchId = strReturn
		End Get
	End Property
	Public ReadOnly Property PublicAction() As Boolean
		Get
			If mblnWasSet Then
				' Before SetContent the getter assigns nothing, so the Boolean default False is
				' returned.
				PublicAction = rpU.ConvertToBoolean(rpU.GetAttribute(mobjActionElement, "public"))
			End If
		End Get
	End Property
	Public ReadOnly Property Trigger() As String
		Get
			Dim strReturn As String
			strReturn = ""
			If mblnWasSet Then
				strReturn = rpU.GetAttribute(mobjActionElement, "trigger")
			End If
			Trigger = strReturn
		End Get
	End Property
End Class
