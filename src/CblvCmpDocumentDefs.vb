' Holds instance state for this partial class, including an MSXML DOM node list, Boolean flags and
' an Integer.
Partial Friend Class CblvCmpDocumentDefs
	Private mobjDocumentList As MSXML2.IXMLDOMNodeList
	Private mblnPseudoDoc As Boolean
	Private mlngTheBigistId As Integer
	Private mblnViewDoc As Boolean

End Class
