' Wraps one XML segment element of a document definition and answers layout and property questions
' about it, mostly by reading the element's node name, attributes or child nodes. SetContent must
' run first: it stores the element and clears several cached values. Several getters return a
' default until then, and SegmentType returns an empty string. Widths, the table-face flag, the
' level and the first-on-line flag are cached in fields, where 0 or a non-positive value means
' "not yet computed" and -1 marks a segment that is not an element. Option Compare Text makes
' every string comparison here case-insensitive, so "Area" matches "area".
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class CblvCrpXDSSegment
	'local variable(s) to hold property value(s)
	Private mobjPreviousSegment As CblvCrpXDSSegment 'local copy
    Private mobjParSpecifSegmElem As MSXML2.IXMLDOMElement
    Private mobjAssistSpecVarsElm As MSXML2.IXMLDOMElement
    Private mobjReadTempParElem As MSXML2.IXMLDOMElement
    Private mobjDocument As CblvCrpDocEnclosure
    Private mobjSegmElm As MSXML2.IXMLDOMElement
    Private mblnWillBeRemoved As Boolean
    Private mlngSbeManager As Long = -1
    Private mobjError As New CError
    Private mblnExistPreviousSegment As Boolean
    Private mblnRemovedFromRole As Boolean = False
    ''' <summary>
    ''' Tri-state cache for IsItTableFaceArea: 0 means not yet decided, 1 means yes and -1 means no.
    ''' </summary>
    Private mintIsItTableFaceArea As Short
    Private mobjDocLngNds As MSXML2.IXMLDOMNodeList = Nothing
    Private mstrCreatedScripts As String
    Private mstrReadTmpEditIf As String
    Private mstrParEditIfVrNm As String
    Private mstrEditIfVarName As String
    Private mstrDTypeParts(4) As String
    Private mstrFTypeParts(4) As String
    ''' <summary>
    ''' Width caches are recomputed whenever they hold 0 or less, so a -1 stored for a non-element
    ''' segment is worked out again on each read.
    ''' </summary>
    Private mintSegmentWidth As Short
    Private mintSgLabelWidth As Short
    Private mintSgFieldWidth As Short
    Private mintSegmentLevel As Short
    Private mblnFirstOnLine As Boolean
    Private mintInTableArea As Short
    Private mintActualSkey As Short
    Private mintRepeatable As Short
	Private mintVarNumber As Short
	Private mstrInfluenceCxd As String = ""
    Private mstrInfluence As String
    Private mblnOnRepBrn As Boolean
    Private mstrParNmWay As String
    Private mstrHReadShtBrn As String
	Private mblnWasSet As Boolean
	''' <summary>
	''' Resets the field width, segment width, repeatable, language-node and table caches so that
	''' they are recomputed from the new element.
	''' </summary>
	Public Sub SetContent(ByRef objSegmentElement As MSXML2.IXMLDOMElement)
		mobjSegmElm = objSegmentElement
		mblnWasSet = True
		mintRepeatable = 0
		mobjDocLngNds = Nothing
		mintIsItTableFaceArea = 0
		mblnWillBeRemoved = False
		mintInTableArea = 0
		mintSgFieldWidth = 0
		mintSegmentWidth = 0
	End Sub
	Public ReadOnly Property IsItTableFaceArea() As Boolean
		Get
			If Not mblnWasSet Then Exit Property
			' Only area segments get a decision cached, so for any other segment type the value
			' stays 0, the check runs on every read and the result is False.
			If mintIsItTableFaceArea = 0 Then
				If SegmentType = "area" Then
					' An area that has concept "inline" and is repeatable is stored as 1 and
					' reported as a table face; any other area is stored as -1.
					If Concept = "inline" And Repeatable Then
						mintIsItTableFaceArea = 1
					Else
						mintIsItTableFaceArea = -1
					End If
				End If
			End If
			If mintIsItTableFaceArea = 1 Then IsItTableFaceArea = True
		End Get
	End Property
	Public ReadOnly Property IsItNoTableArea() As Boolean
		Get
			If Not mblnWasSet Then Exit Property
			' True only for areas that are not table faces, so an inline repeatable area gives
			' False.
			If SegmentType = "area" And Not IsItTableFaceArea Then
				IsItNoTableArea = True
			End If
		End Get
	End Property
    Public ReadOnly Property ElemFieldWidth() As Short
		Get
			If mintSgFieldWidth <= 0 Then
				If SegmentType <> "element" Then
					mintSgFieldWidth = -1
				Else
					' CheckFTypeParts runs before GetFieldWidth, which receives the mstrFTypeParts
					' array together with the element.
					CheckFTypeParts()
					mintSgFieldWidth = GetFieldWidth(mobjSegmElm, mstrFTypeParts)
				End If
			End If
			ElemFieldWidth = mintSgFieldWidth
		End Get
	End Property
    Public ReadOnly Property ElementWidth() As Short
		Get
			If mintSegmentWidth <= 0 Then
				If SegmentType <> "element" Then
					mintSegmentWidth = -1
				Else
					' Inside a table area the width is the larger of label and field width: a
					' label of 80 and a field of 120 gives 120.
					If InTableArea Then
						If ElemLabelWidth > ElemFieldWidth Then
							mintSegmentWidth = ElemLabelWidth
						Else
							mintSegmentWidth = ElemFieldWidth
						End If
					Else
						' Outside a table, a txa field adds 16 to the field width, and any other
						' field adds the label width plus 38, so a field of 100 with a label of 60
						' gives 198.
						If FTypePart0 = "txa" Then
							mintSegmentWidth = ElemFieldWidth + 16
						Else
							mintSegmentWidth = ElemFieldWidth + ElemLabelWidth + 16 + 22
						End If
					End If
				End If
			End If
			ElementWidth = mintSegmentWidth
		End Get
	End Property
    Private ReadOnly Property ElemLabelWidth() As Short
		Get
			If mintSgLabelWidth <= 0 Then
				If SegmentType <> "element" Then
					mintSgLabelWidth = -1
				Else
					' The label width depends on FirstOnLine as well as the label text.
					mintSgLabelWidth = GetLblWidth(Label, FirstOnLine)
				End If
			End If
			ElemLabelWidth = mintSgLabelWidth
		End Get
	End Property
    ''' <summary>
    ''' Only a True result is cached in mblnFirstOnLine, so a False result is worked out again on
    ''' each read.
    ''' </summary>
    Public ReadOnly Property FirstOnLine() As Boolean
		Get
            '7/7/06
            If mblnFirstOnLine Then
                FirstOnLine = mblnFirstOnLine
            Else
                If SegmentType = "area" Then
                    FirstOnLine = True
                ElseIf Repeatable Then
                    FirstOnLine = True
                    ' Reading this property on a repeatable segment also assigns "block" to
                    ' Concept, so the getter has a side effect.
                    Concept = "block" '1/10/08 for disjointClassTree
                Else
                    ' A segment starts a line when a break precedes it or when there is no
                    ' previous segment at all.
                    If ExistBreakBeforeSegment Or Not mblnExistPreviousSegment Then
                        FirstOnLine = True
                    Else
                        FirstOnLine = False
                    End If
                End If
                mblnFirstOnLine = FirstOnLine
            End If
		End Get
	End Property
	Public ReadOnly Property ExistPreviousSegment() As Boolean
		Get
			ExistPreviousSegment = mblnExistPreviousSegment
		End Get
	End Property
    Public ReadOnly Property ExistBreakBeforeSegment() As Boolean
        Get
            ' Starts from the previous segment's right break, and any of this segment's own
            ' left-break conditions below forces True.
            If mblnExistPreviousSegment Then
                ExistBreakBeforeSegment = PreviousSegment.HasSegmRightBreak
            Else
                ExistBreakBeforeSegment = False
            End If
            If SegmentType = "area" Then
                ExistBreakBeforeSegment = True
            ElseIf Repeatable Then
                ExistBreakBeforeSegment = True
            ElseIf Left(FType, 3) = "txa" Then 'f,5/5/08
                ExistBreakBeforeSegment = True
            ElseIf Concept = "block" Or Concept = "left-break" Then 'f,5/5/08
                ExistBreakBeforeSegment = True
            ElseIf ExistBreakBeforeSegment Then
                ExistBreakBeforeSegment = True
            Else
                ExistBreakBeforeSegment = False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Checks the given element, or this segment's element when none is passed. It is True for an
    ''' area, a repeatable segment, an f-type starting with "txa", or concept "block" or
    ''' "left-break".
    ''' </summary>
    Public ReadOnly Property HasSegmLeftBreak(Optional ByVal objChldElm As MSXML2.IXMLDOMElement = Nothing) As Boolean
        Get
            If objChldElm Is Nothing Then objChldElm = mobjSegmElm
            If objChldElm.nodeName = "area" Then
                HasSegmLeftBreak = True
            ElseIf rXdU.IsSegmentRepeatable(objChldElm) Then
                HasSegmLeftBreak = True
            ElseIf Left(rpU.GetAttribute(objChldElm, "f-type"), 3) = "txa" Then
                HasSegmLeftBreak = True
            ElseIf rpU.GetAttribute(objChldElm, "concept") = "block" _
            Or rpU.GetAttribute(objChldElm, "concept") = "left-break" Then
                HasSegmLeftBreak = True
            Else
                HasSegmLeftBreak = False
            End If
        End Get
    End Property
    ''' <summary>
    ''' Mirrors HasSegmLeftBreak, but accepts "right-break" instead of "left-break": concept
    ''' "right-break" gives a right break and no left break.
    ''' </summary>
    Public ReadOnly Property HasSegmRightBreak(Optional ByVal objChldElm As MSXML2.IXMLDOMElement = Nothing) As Boolean
        Get
            If objChldElm Is Nothing Then objChldElm = mobjSegmElm
            If objChldElm.nodeName = "area" Then
                HasSegmRightBreak = True
            ElseIf rXdU.IsSegmentRepeatable(objChldElm) Then
                HasSegmRightBreak = True
            ElseIf Left(rpU.GetAttribute(objChldElm, "f-type"), 3) = "txa" Then
                HasSegmRightBreak = True
            ElseIf rpU.GetAttribute(objChldElm, "concept") = "block" _
            Or rpU.GetAttribute(objChldElm, "concept") = "right-break" Then
                HasSegmRightBreak = True
            Else
                HasSegmRightBreak = False
            End If
        End Get
    End Property
    Public ReadOnly Property SecrecyLev() As String
        Get
            ' Elements whose tag ends in "Def" keep this value in a child element, and all other
            ' elements keep it in an attribute.
            If Right(mobjSegmElm.tagName, 3) = "Def" Then
                SecrecyLev = mobjSegmElm.selectSingleNode("secrecy-lev").text
            Else
                SecrecyLev = rpU.GetAttribute(mobjSegmElm, "secrecy-lev")
            End If
        End Get
    End Property
    Public ReadOnly Property Section() As String
        Get
            ' Uses the same "Def" rule as SecrecyLev: the child element's text for Def elements,
            ' otherwise the attribute.
            If Right(mobjSegmElm.tagName, 3) = "Def" Then
                Section = mobjSegmElm.selectSingleNode("section").text
            Else
                Section = rpU.GetAttribute(mobjSegmElm, "section")
            End If
        End Get
    End Property
	Public ReadOnly Property SegmentType() As String
		Get
			SegmentType = ""
            ' Any node name ending in "Def" is reported as "document", so for example "reportDef"
            ' becomes "document".
            If mblnWasSet Then SegmentType = mobjSegmElm.nodeName
            If Right(SegmentType, 3) = "Def" Then SegmentType = "document"
		End Get
	End Property
    Public Property InfluenceCxd() As String '8/7/06
        Get
            InfluenceCxd = mstrInfluenceCxd
        End Get
        Set(ByVal Value As String)
            mstrInfluenceCxd = Value
        End Set
    End Property
    Public Property Influence() As String '8/7/06
        Get
            Influence = mstrInfluence
        End Get
        Set(ByVal Value As String)
            mstrInfluence = Value
        End Set
    End Property
	Public Property SegmentLevel() As Short
		Get
            If Not mblnWasSet Then
                SegmentLevel = -1
            End If
            ' A Def element keeps the default level of 0. Any other element counts the steps up to
            ' its nearest Def ancestor, so an element inside an area inside the Def gives 2.
            If Right(mobjSegmElm.nodeName, 3) = "Def" Then
            ElseIf mintSegmentLevel = 0 Then
                Dim objSgElmAux As MSXML2.IXMLDOMElement
                objSgElmAux = mobjSegmElm
                Do While Right(objSgElmAux.nodeName, 3) <> "Def"
                    SegmentLevel = SegmentLevel + 1
                    objSgElmAux = objSgElmAux.parentNode
                Loop
                ' A computed level of 0 is treated as uncached, and the setter can replace the
                ' counted value.
                mintSegmentLevel = SegmentLevel
            Else
                SegmentLevel = mintSegmentLevel
            End If
		End Get
		Set(ByVal Value As Short)
			mintSegmentLevel = Value
		End Set
	End Property
    Public ReadOnly Property Label() As String
        Get
            Label = GetPropertyValue("label")
        End Get
    End Property
    Public ReadOnly Property LabelBy() As String
        Get
            LabelBy = GetPropertyValue("label-by")
        End Get
    End Property
    Public ReadOnly Property FormTab() As String
        Get
            FormTab = GetPropertyValue("form-tab")
        End Get
    End Property
    Private ReadOnly Property LabelsForTable() As String()
        Get
            Dim lngInd As Long
            ' The array holds one slot per language node plus slot 0 for the default label, so two
            ' language nodes give three entries.
            Dim strArr(OwnerDocLangNodes.length) As String
            strArr(0) = LabelForTable()
            For lngInd = 1 To UBound(strArr)
                ' Slot i takes the language code from node i-1.
                strArr(lngInd) = LabelForTable(rpU.GetAttribute(OwnerDocLangNodes.item(lngInd - 1), "code"))
            Next
            LabelsForTable = strArr
        End Get
    End Property
    Private ReadOnly Property Labels() As String()
        Get
            Dim lngInd As Long
            Dim strArr(OwnerDocLangNodes.length) As String
            strArr(0) = Label
            For lngInd = 1 To UBound(strArr)
                ' Slot i takes the language code from node i-1, matching LabelsForTable.
                strArr(lngInd) = GetLangLabel(rpU.GetAttribute(OwnerDocLangNodes.item(lngInd - 1), "code"))
            Next lngInd
            Labels = strArr
        End Get
    End Property
    Private Function LabelForTable(Optional ByVal strForLangCode As String = "") As String
        ' With no language code the plain label-for-table property is read; otherwise the
        ' language-specific property is read through rXdU.GetLangProperty.
        If strForLangCode = "" Then
            LabelForTable = Trim(GetPropertyValue("label-for-table"))
        Else
            LabelForTable = Trim(rXdU.GetLangProperty(mobjSegmElm, "label-for-table", strForLangCode, False))
        End If
        ' An empty or all-space table label falls back to the ordinary label for the same
        ' language.
        If LabelForTable = "" Then LabelForTable = GetLangLabel(strForLangCode)
    End Function
    Private Function GetLangLabel(Optional ByVal strForLangCode As String = "") As String
        ' The application's default customer language is served from the plain label property, the
        ' same as an empty code.
        If strForLangCode = "" Or strForLangCode = rpSettings.AppSettings.BasicCustomerDefaultLang Then
            GetLangLabel = Trim(GetPropertyValue("label"))
        Else
            GetLangLabel = Trim(rXdU.GetLangProperty(mobjSegmElm, "label", strForLangCode, False))
        End If
    End Function
    Public ReadOnly Property Id() As String
        Get
            Id = GetPropertyValue("id")
        End Get
    End Property
    Public ReadOnly Property Name() As String
        Get
            Name = GetPropertyValue("name")
        End Get
    End Property
    Public ReadOnly Property Short_Renamed() As String
        Get
            Short_Renamed = GetPropertyValue("short")
            ' Falls back to Name when the short value is empty.
            If Short_Renamed = "" Then
                Short_Renamed = Name
            End If
        End Get
    End Property
    Public ReadOnly Property AppearIf() As String
        Get
            AppearIf = GetPropertyValue("appear-if")
        End Get
    End Property
    Public ReadOnly Property AppearIfForScript() As String
        Get
            ' Passes the raw appear-if expression to rpU.TranslateExprToJS with the context
            ' "segment".
            AppearIfForScript = rpU.TranslateExprToJS(AppearIf, "segment", "")
        End Get
    End Property
    Public ReadOnly Property EditIf() As String
        Get
            EditIf = GetPropertyValue("edit-if")
        End Get
    End Property
    Public ReadOnly Property EditIfForScript() As String
        Get
            ' Passes the raw edit-if expression to rpU.TranslateExprToJS with the same "segment"
            ' context as AppearIfForScript.
            EditIfForScript = rpU.TranslateExprToJS(EditIf, "segment", "")
        End Get
    End Property

End Class
