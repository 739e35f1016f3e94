' Loads a document definition element into the instance. It builds the action set from that
' element's action nodes, records the role folder, pushes the form width to the page-creation
' settings and flags the instance as set.
Option Strict Off
Option Explicit On

Imports vb = Microsoft.VisualBasic

Imports Microsoft.VisualBasic
Imports MSXML2
Partial Friend Class CblvCrpDocEnclosure
	
    ''' <summary>
    ''' Becomes True only at the end of SetContent.
    ''' </summary>
    Private mblnWasSet As Boolean
	Private mobjError As New CError
	
	Private mintMaxDeep As Short
	Private mstrDocLangs() As String
	Private mobjDocDefElement As IXMLDOMElement
	
	Private mobjActions As CblvCrpActions
	
	Private mintRepeatIdxAccToDoc As Short 'never do it by actions, but by doc
	Private mstrRoleFolder As String
	Private mstrRoleSubFld As String
	Private mstrScripts As String
	
	Private mstrToolLevRestr() As String
	
	Private mobjDatHReadTemp As New CdatXML
	
	
	Private mobjDatHRLngTemps() As CdatXML
	

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub SetContent(ByRef objDocDefElement As IXMLDOMElement, ByRef strRoleFolder As String)
        mobjDocDefElement = objDocDefElement
        mobjActions = New CblvCrpActions
        mstrDocLangs = Nothing
        RpTransfer.rpCreatingPgs.FormWidthSett = FormWidth
        ' Selects the action elements beneath cba or content children. An action inside cba is
        ' kept only when its match attribute is empty, and an action outside cba is always kept.
        mobjActions.SetContent(mobjDocDefElement.selectNodes("*[name()='cba' or name()='content']//action[(ancestor::cba and @match='') or not(ancestor::cba)]"))
        mstrRoleFolder = strRoleFolder
        mblnWasSet = True
    End Sub
End Class
