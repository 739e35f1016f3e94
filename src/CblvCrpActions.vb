' Wraps a node list of action elements so callers can find an action by its name attribute or by
' zero-based position, each hit returning a new CblvCrpSingleAction bound to that element.
' SetContent must run first; before that, lookups return Nothing and Length returns zero.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Friend Class CblvCrpActions
	
    'local variable(s) to hold property value(s)
    Private mobjActionNodeList As IXMLDOMNodeList
    
    Private mblnWasSet As Boolean    'Whether this has been initialized
    
    Public Sub SetContent(ByRef objActionNodeList As IXMLDOMNodeList)
        mobjActionNodeList = objActionNodeList
        mblnWasSet = True
    End Sub
    
    Public Function SelectAction(ByRef strActionName As String) As CblvCrpSingleAction
        
        Dim i As Short
        Dim objActionElement As IXMLDOMElement
        
        If Not mblnWasSet Then Exit Function
        
        For i = 0 To mobjActionNodeList.length - 1
            objActionElement = mobjActionNodeList.item(i)
            
            ' Option Compare Text makes this name match case-insensitive; the first element whose
            ' name matches wins, so a later duplicate is never returned, and no match leaves the
            ' result Nothing.
            If objActionElement.getAttribute("name") = strActionName Then
                SelectAction = New CblvCrpSingleAction
                Call SelectAction.SetContent(objActionElement)
                Exit Function
            End If
        Next i
        
    End Function
    
    Public ReadOnly Property Length() As Integer
        Get
            If Not mblnWasSet Then Exit Property
            Length = mobjActionNodeList.length
        End Get
    End Property
    
    Public Function Item(ByRef lngIndex As Integer) As CblvCrpSingleAction
        
        If Not mblnWasSet Then Exit Function
        ' An index equal to or past the list length returns Nothing rather than a wrapper, e.g.
        ' index 3 on a three-action list.
        If lngIndex >= mobjActionNodeList.length Then Exit Function
        
        'UPGRADE_WARNING: Couldn't resolve default property of object mobjActionNodeList.item(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Item = New CblvCrpSingleAction
        'UPGRADE_WARNING: Couldn't resolve default property of object mobjActionNodeList.item(). Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        Call Item.SetContent(mobjActionNodeList.item(lngIndex))
        
    End Function
    
    
    ''' <summary>
    ''' Keeps lookups disabled until SetContent is called.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        'Initialize private variables
        mblnWasSet = False
    End Sub
    
    
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub
    
End Class
