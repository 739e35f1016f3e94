' Declares the contract for an object that holds an XML DOM element, completes it from a segment
' context or a base element, and reports its completion state and errors.
Imports MSXML2

Friend Interface _CblvCmpChild
    Sub Complete(ByRef strSegmentContext As String,
                 Optional ByRef strViewSrcDocName As String = "")
    ''' <summary>
    ''' The three required flags pick which attribute groups are cleared, and the inherit flag is
    ''' false when omitted.
    ''' </summary>
    Sub ClearServiceAttributes(ByRef blnClearUncommmon As Boolean,
                               ByRef blnClearCommon As Boolean,
                               ByRef blnClearTakeFrom As Boolean,
                               Optional ByRef blnClearInheritService As Boolean = False)
    Sub CompleteFromBase(ByRef objBaseSegmentElement As IXMLDOMElement)

    ReadOnly Property IsComplete As Boolean
    ReadOnly Property WasAnythingCompleted As Boolean
    Sub SetEl(ByRef objElement As IXMLDOMElement)
    ReadOnly Property Node As IXMLDOMNode
    ReadOnly Property RpError As CError
End Interface
