' Implements the _CblvCmpChild interface with no logic: every Sub returns without touching its
' arguments, both Boolean properties yield False, and both object properties yield Nothing.
Imports MSXML2

Friend Class CblvCmpChild
  Implements _CblvCmpChild

  ''' <summary>
  ''' ByRef arguments, including the optional view document name, come back unchanged.
  ''' </summary>
  Public Sub Complete(ByRef strSegmentContext As String, Optional ByRef strViewSrcDocName As String = "") Implements _CblvCmpChild.Complete
  End Sub
  Public Sub ClearServiceAttributes( _
      ByRef blnClearUncommmon As Boolean, _
      ByRef blnClearCommon As Boolean, _
      ByRef blnClearTakeFrom As Boolean, _
      Optional ByRef blnClearInheritService As Boolean = False _
      ) Implements _CblvCmpChild.ClearServiceAttributes
  End Sub
  Public Sub CompleteFromBase( _
      ByRef objBaseSegmentElement As IXMLDOMElement _
      ) Implements _CblvCmpChild.CompleteFromBase
  End Sub
  ''' <summary>
  ''' With no Return in the getter, Visual Basic hands back the Boolean default, False.
  ''' </summary>
  Public ReadOnly Property IsComplete() As Boolean Implements _CblvCmpChild.IsComplete
    Get
    End Get
  End Property
  ''' <summary>
  ''' Likewise yields False, since the getter assigns nothing.
  ''' </summary>
  Public ReadOnly Property WasAnythingCompleted() As Boolean Implements _CblvCmpChild.WasAnythingCompleted
    Get
    End Get
  End Property
  ''' <summary>
  ''' Always Nothing.
  ''' </summary>
  Public ReadOnly Property RpError() As CError Implements _CblvCmpChild.RpError
    Get
      Return Nothing
    End Get
  End Property

  Public ReadOnly Property Node() As IXMLDOMNode Implements _CblvCmpChild.Node
    Get
      Return Nothing
    End Get
  End Property

  ''' <summary>
  ''' The element passed in is not kept, so Node still returns Nothing afterward.
  ''' </summary>
  Public Sub SetEl(ByRef objElement As MSXML2.IXMLDOMElement) Implements _CblvCmpChild.SetEl
  End Sub
End Class
