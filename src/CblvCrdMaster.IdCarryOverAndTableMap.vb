Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvCrdMaster
	Implements _CMainCLASS
	
    'local variable(s) to hold property value(s)
    
    ''' <summary>
    ''' Records which old array and XDS ids carry over to the new ones when an old and a new segment
    ''' still match. They match when the first 3 characters of source, the source-key and the first
    ''' 4 characters of repeat are all equal. On any mismatch it returns True without recording
    ''' anything, so that segment's ids do not carry over. False is only passed up from a child
    ''' call.
    ''' </summary>
    Private Function EkeActualizArrOutWithSegm(ByRef objSegmElement As IXMLDOMElement, _
                                        ByRef objOldSegmElement As IXMLDOMElement, _
                                        ByRef strDADIdsAct() As String, _
                                        ByRef strXDSIdsAct() As String, _
                                        ByRef objDocDADElem As IXMLDOMElement, _
                                        ByRef objOldDocDADElem As IXMLDOMElement _
                                        ) As Boolean
        
        Dim objAreaNodeList As IXMLDOMNodeList
        Dim objChildSegmOldElement As IXMLDOMElement
        Dim objChildSegmElement As IXMLDOMElement
        Dim objOldDADDocDADElem As IXMLDOMElement
        Dim objNewDADDocDADElem As IXMLDOMElement
        
        ' Option Compare Text makes these string comparisons, and the node-name Select Case below,
        ' case-insensitive.
        If Left$(objOldSegmElement.getAttribute("source"), 3) = Left$(objSegmElement.getAttribute("source"), 3) Then
            'The two segments have the same source
            If rpU.GetAttribute(objOldSegmElement, "source-key") = rpU.GetAttribute(objSegmElement, "source-key") Then
                'The two segments have the same key
                If Left$(objOldSegmElement.getAttribute("repeat"), 4) = Left$(objSegmElement.getAttribute("repeat"), 4) Then
                    'The two segments have the same number of repetitions
                    Select Case objSegmElement.nodeName
                        ' An area's own XDS id is registered below, only after all its matched
                        ' children have been handled.
                        Case "area"
                            'Check each child segment of the area
                            objAreaNodeList = objSegmElement.selectNodes("./*[@short]")
                            ' Children pair up by their short attribute. A new child with no old
                            ' counterpart is skipped, and none of its ids are recorded.
                            For Each objChildSegmElement In objAreaNodeList
                                objChildSegmOldElement = objOldSegmElement.selectSingleNode("./*[@short='" & _
                                        objChildSegmElement.getAttribute("short") & "']")
                                If Not objChildSegmOldElement Is Nothing Then
                                    If Not EkeActualizArrOutWithSegm(objChildSegmElement, objChildSegmOldElement, _
                                                strDADIdsAct, strXDSIdsAct, objDocDADElem, objOldDocDADElem) Then
                                        Return False
                                    End If
                                End If
                            Next
                        Case "element"
                            ' Both DAD documents are expected to hold an array whose id equals the
                            ' segment's dad-id.
                            objOldDADDocDADElem = objOldDocDADElem.selectSingleNode("./array[@id='" & _
                                                objOldSegmElement.getAttribute("dad-id") & _
                                                "']")
                            objNewDADDocDADElem = objDocDADElem.selectSingleNode("./array[@id='" & _
                                                objSegmElement.getAttribute("dad-id") & _
                                                "']")
                            ' If table, distance, basic or key-owner changed, the array cannot be
                            ' reused, and returning here also skips this element's XDS id.
                            ' Otherwise the new dad-id goes into slot old dad-id minus
                            ' CreatingDADStartNumber. For example, old 1005 with a start of 1000
                            ' fills slot 5, so strDADIdsAct must reach that index.
                            If objOldDADDocDADElem.getAttribute("table") <> objNewDADDocDADElem.getAttribute("table") _
                                        Or objOldDADDocDADElem.getAttribute("distance") <> objNewDADDocDADElem.getAttribute("distance") _
                                        Or objOldDADDocDADElem.getAttribute("basic") <> objNewDADDocDADElem.getAttribute("basic") _
                                        Or objOldDADDocDADElem.getAttribute("key-owner") <> objNewDADDocDADElem.getAttribute("key-owner") _
                                        Then
                                Return True
                            Else
                                'Register the array Id actualized
                                strDADIdsAct(CInt(objOldSegmElement.getAttribute("dad-id")) - _
                                                rpSettings.AppSettings.CreatingDADStartNumber _
                                                ) = objSegmElement.getAttribute("dad-id")
                            End If
                        ' Other node kinds only get their XDS id registered. Its slot is old id
                        ' minus SyntaxOtherStartXdsId, for example 2003 - 2000 = slot 3.
                        Case Else
                            'Do nothing
                    End Select
                    
                    'Register the XDS Id actualized
                    strXDSIdsAct(CInt(objOldSegmElement.getAttribute("id")) - _
                                rpSettings.AppSettings.SyntaxOtherStartXdsId _
                                ) = objSegmElement.getAttribute("id")
                    Return True
                    
                Else
                    Return True
                End If
            Else
                Return True
            End If
        Else
            Return True
        End If
        
    End Function
    
    ''' <summary>
    ''' Reuses the previous devl-db-tabs file by loading it and saving it back unchanged instead of
    ''' regenerating it from the DAD. Returns False with the error adopted into mobjError if either
    ''' step fails.
    ''' </summary>
    Private Function UseLastVersionCsvMap() As Boolean
        'UPGRADE_NOTE: Object rpDevlDbTabs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim rpDevlDbTabs As CdatTXT
        
        rpDevlDbTabs = New CdatTXT
        UseLastVersionCsvMap = False
        
        'Load the spreadsheet template from the disk
        If Not rpDevlDbTabs.Load("devl-db-tabs", "", "", "", True, False) Then
            'Adopt the error from CdatFile
            mobjError.AdoptContent(rpDevlDbTabs.RpError)
            Exit Function
        End If
        
        'Save the new spreadsheet
        If Not rpDevlDbTabs.Save("devl-db-tabs", "", "", "", "", "") Then
            'Adopt the error from CdatFile
            mobjError.AdoptContent(rpDevlDbTabs.RpError)
            Exit Function
        End If
        
        UseLastVersionCsvMap = True
       
    End Function
    
    ''' <summary>
    ''' Regenerates devl-db-tabs by transforming the DAD document with the syst-dadtbs-xsl
    ''' stylesheet. Both loads must succeed before the transform, so a failed load leaves the saved
    ''' map untouched. The wizard item added first is only changed to the done text on success.
    ''' </summary>
    Private Function MakeDbTabsCsvMap() As Boolean
        'UPGRADE_NOTE: Object rpDevlDbTabs may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim rpDevlDbTabs As CdatTXT
        'UPGRADE_NOTE: Object rpDad may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim rpDad As CdatDAD
        'UPGRADE_NOTE: Object rpXslt may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
        Dim rpXslt As CdatXML
        
        rpDevlDbTabs = New CdatTXT
        rpDad = New CdatDAD
        rpXslt = New CdatXML
        
        'Update the wizard
        frmMain.WizardAddDoneItem(rpLang("CblvCrdMaster", 6, 9, 1, False, "", False))
        
        'Load the XSL stylesheet from the disk
        If Not rpXslt.Load("syst-dadtbs-xsl", "", "", 0, "", False, False) Then
            'Adopt the error from CdatXML
            mobjError.AdoptContent(rpXslt.RpError)
            ' Exit Function returns the default False.
            Exit Function
        End If
        
        'Load the DAD database creation script
        If Not rpDad.Load("version", False) Then
            'Adopt the error from CdatFile
            mobjError.AdoptContent(rpDad.RpError)
            Exit Function
        End If
        
        'Create the database table map
        'UPGRADE_WARNING: Couldn't resolve default property of object rpDevlDbTabs.Content. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
        rpDevlDbTabs.Content = TransformElem(rpDad.DocumentElement, rpXslt.DOM)
        
        'Save the new spreadsheet
        If Not rpDevlDbTabs.Save("devl-db-tabs", "", "", "", "", "") Then
            'Adopt the error from CdatFile
            mobjError.AdoptContent(rpDevlDbTabs.RpError)
            Exit Function
        End If
        
        'Update the wizard
        frmMain.WizardChangeLastItem(rpLang("CblvCrdMaster", 6, 10, 1, False, "", False))
        
        MakeDbTabsCsvMap = True
    End Function
    
#Region "Interface properties and methods"
    '------------------------------------------------------------------------------
    'Interface properties and methods
    '------------------------------------------------------------------------------
    
    Public ReadOnly Property RpError() As CError Implements _CMainCLASS.RpError
		Get
			RpError = mobjError
		End Get
    End Property
    
    ''' <summary>
    ''' No parameters are used: reading always gives an empty string, and assigned values are
    ''' dropped.
    ''' </summary>
    Public Property Parameters() As String Implements _CMainCLASS.Parameters
		Get
			Parameters = ""
		End Get
		Set(ByVal Value As String)
			
		End Set
    End Property
    
    Public ReadOnly Property DAD() As MSXML2.DOMDocument60
        Get
            ' Loaded only on first read, so later reads return the same DOM.
            If Not mobjDatDAD.Loaded Then
                Call mobjDatDAD.Load("", False)
            End If
            DAD = mobjDatDAD.DOM
        End Get
    End Property
    
#End Region
    
End Class
