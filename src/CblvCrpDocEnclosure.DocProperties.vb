' Exposes the settings of one XML document-definition element (mobjDocDefElement) as typed
' read-only properties, and also saves the HTML read templates and lists the document's languages.
' Many getters check mblnWasSet first and fall back to an empty string, Nothing or an application
' setting; the rest read the element directly, so they need it to be assigned. Values come from
' child-element text, attributes and XPath queries, or from named values inside the text of
' children such as "schemas" and "form-properties". Some properties are built from others, for
' example SchemasXsdTypeCreation, DBName and Table. Option Compare Text makes every string
' comparison here case-insensitive.
Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Partial Friend Class CblvCrpDocEnclosure

	'app-folder
	Public ReadOnly Property AppTypeFolder() As String
		Get

			AppTypeFolder = ""
			If mblnWasSet Then
				' Reads the "app-folder" value out of the text of the "dad-info" child, so an
				' absent child or missing value gives whatever GetWordValue returns for it.
				AppTypeFolder = RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "dad-info"), "app-folder", False)
			End If

		End Get
	End Property
	'Has application relation (part of linkage)
	Public ReadOnly Property HasAppMapping() As Boolean
		Get
			' There is no mblnWasSet guard here, and the result stays False unless at least one
			' "mapp-to-app" child exists.
			If Not mobjDocDefElement.selectSingleNode("mapp-to-app") Is Nothing Then HasAppMapping = True
		End Get
	End Property
	Public ReadOnly Property GetMappToAppNdList() As MSXML2.IXMLDOMNodeList
		Get
			GetMappToAppNdList = mobjDocDefElement.selectNodes("mapp-to-app")
		End Get
	End Property
	Public ReadOnly Property Short_Renamed() As String
		Get
			Short_Renamed = ""
			If mblnWasSet Then
				Short_Renamed = RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "short")
			End If

		End Get
	End Property
	Public ReadOnly Property Icon() As String
		Get
			Icon = ""
			If mblnWasSet Then
				Icon = RpTransfer.rXdU.IconName(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "icon"))
			End If

		End Get
	End Property
	Public ReadOnly Property IconNameColorable() As String
		Get
			IconNameColorable = ""
			If mblnWasSet Then
				IconNameColorable = RpTransfer.rXdU.IconNameColorable(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "icon"))
			End If

		End Get
	End Property
	Public ReadOnly Property IconColorable() As Boolean
		Get
			' Unlike Icon, this reads the element even when mblnWasSet is False, and it is True
			' only when the icon text starts with "colorable|".
			IconColorable = RpTransfer.rpU.StartsWith(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "icon"), "colorable|")

		End Get
	End Property
	Public ReadOnly Property Descr() As String
		Get
			Descr = ""
			If mblnWasSet Then
				Descr = RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "descr")
			End If

		End Get
	End Property
	Public ReadOnly Property Comment() As String
		Get
			Comment = ""
			If mblnWasSet Then
				Comment = RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "comment")
			End If

		End Get
	End Property
	Public ReadOnly Property Color() As String
		Get

			Color = ""
			If mblnWasSet Then
				' The colour comes from the named "color" value in the "form-properties" text; an
				' empty result falls back to the application-wide initial document colour.
				Color = RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "form-properties"), "color", False)
				If Color = "" Then Color = RpTransfer.rpSettings.AppSettings.InitDocumentColor
			End If

		End Get
	End Property
	Public ReadOnly Property FormWidth() As Short
		Get

			' The application page-form width is the default, and a non-empty "width" value in
			' "form-properties" replaces it; Option Strict Off lets the converted value be
			' assigned to Short implicitly.
			FormWidth = RpTransfer.rpSettings.AppSettings.PagesFormsWidth
			If mblnWasSet Then
				Dim lstrWidth As String
				lstrWidth = RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "form-properties"), "width", False)
				If lstrWidth <> "" Then FormWidth = RpTransfer.rpU.ConvStrToInt(lstrWidth)
			End If

		End Get
	End Property
	Public ReadOnly Property Groups() As String
		Get
			Groups = ""
			If mblnWasSet Then
				Groups = RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "group")
			End If

		End Get
	End Property
	Public ReadOnly Property PrintTempsElem() As MSXML2.IXMLDOMElement
		Get
			PrintTempsElem = Nothing
			If mblnWasSet Then
				' selectSingleNode returns a node, and Option Strict Off lets it be assigned to an
				' element-typed result; if there is no "print-temps" child, the result is Nothing.
				PrintTempsElem = mobjDocDefElement.selectSingleNode("print-temps")
			End If

		End Get
	End Property
	Public ReadOnly Property DocDefNode() As MSXML2.IXMLDOMElement
		Get
			DocDefNode = Nothing
			If mblnWasSet Then
				DocDefNode = mobjDocDefElement
			End If
		End Get
	End Property

	Public ReadOnly Property MaskedElements() As MSXML2.IXMLDOMNodeList
		Get
			MaskedElements = Nothing
			' Matches element nodes at any depth under "content" whose mask attribute is present
			' and not empty.
			If mblnWasSet Then MaskedElements = mobjDocDefElement.selectNodes("content//element[@mask!='']")
		End Get
	End Property
	Public ReadOnly Property BinDadPath() As String
		Get
			BinDadPath = RpTransfer.rpU.GetChildNdAttr(mobjDocDefElement, "content/area[@name='x_common']/element[@name='deleted']", "dad-path")
		End Get
	End Property
	Public ReadOnly Property ExtAppPurposeList() As String
		'Converts the non-empty "purpose" attributes of the mapp-to-app elements to a comma-separated String
		Get

			ExtAppPurposeList = ""
			Dim lobjXOBjNdList As MSXML2.IXMLDOMNodeList
			' The XPath already drops empty purpose attributes, and Trim then strips each value
			' before it is joined. For example, purposes "a", "" and " b " give "a,b".
			lobjXOBjNdList = mobjDocDefElement.selectNodes("mapp-to-app/@purpose[.!='']")
			Dim lobjXObjElement As MSXML2.IXMLDOMNode
			For	Each lobjXObjElement In lobjXOBjNdList
				' A comma is added only once the accumulated string is non-empty, so the list has
				' no leading separator.
				ExtAppPurposeList = ExtAppPurposeList & IIf(ExtAppPurposeList = "", "", ",") & Trim(lobjXObjElement.text)
			Next lobjXObjElement

		End Get
	End Property
	Public ReadOnly Property UsersRegister() As Boolean
		Get
			If mblnWasSet Then
				' Because of Option Compare Text, "TRUE" or "True" also counts; any other text, or
				' an unset definition, leaves the default False.
				If RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "users-register") = "true" Then UsersRegister = True
			End If
		End Get
	End Property
	Public ReadOnly Property UserDisplNameField() As String
		Get
			' Looks for the first element under content marked as the user's display name and
			' passes it, or Nothing when there is none, to GetSegmentShortBranch; the three
			' properties below follow the same pattern.
			UserDisplNameField = RpTransfer.rXdU.GetSegmentShortBranch(mobjDocDefElement.selectSingleNode("./content//element[@mapp-to-user='displayname']"))
		End Get
	End Property
	Public ReadOnly Property UserLoginIDField() As String
		Get
			UserLoginIDField = RpTransfer.rXdU.GetSegmentShortBranch(mobjDocDefElement.selectSingleNode("./content//element[@mapp-to-user='userid']"))
		End Get
	End Property
	Public ReadOnly Property UserEmailField() As String
		Get
			UserEmailField = RpTransfer.rXdU.GetSegmentShortBranch(mobjDocDefElement.selectSingleNode("./content//element[@mapp-to-user='email']"))
		End Get
	End Property
	Public ReadOnly Property UserLangField() As String
		Get
			UserLangField = RpTransfer.rXdU.GetSegmentShortBranch(mobjDocDefElement.selectSingleNode("./content//element[@mapp-to-user='lang']"))
		End Get
	End Property
	Public ReadOnly Property ArchDadPath() As String
		Get
			ArchDadPath = RpTransfer.rpU.GetChildNdAttr(mobjDocDefElement, "content/area[@name='x_common']/element[@name='archival']", "dad-path")
		End Get
	End Property
	Public ReadOnly Property DadId() As Long
		Get
			' Takes the part of the "pdk-dad-path" attribute that SubstrBetween delimits with "/"
			' and converts it to a Long.
			DadId = RpTransfer.rpU.ConvertToLngLng(RpTransfer.rpU.SubstrBetween(RpTransfer.rpU.GetAttribute(mobjDocDefElement, "pdk-dad-path"), "/"))
		End Get
	End Property

	Public ReadOnly Property VwTpDadPath() As String
		Get
			VwTpDadPath = RpTransfer.rpU.GetChildNdAttr(mobjDocDefElement, "content/area[@name='x_common']/element[@name='view_type']", "dad-path")
		End Get
	End Property
	Public ReadOnly Property ProcsIdDadPath() As String
		Get
			ProcsIdDadPath = RpTransfer.rpU.GetChildNdAttr(mobjDocDefElement, "content/area[@name='x_common']/element[@name='to_process_nd']", "dad-path")
		End Get
	End Property
	Public ReadOnly Property XrefDadPath() As String
		Get
			XrefDadPath = RpTransfer.rpU.GetChildNdAttr(mobjDocDefElement, "content/area[@name='bookmark_properties']/element[@name='reference']", "dad-path")
		End Get
	End Property
	Public ReadOnly Property XrefDadPathFU() As String
		Get
			XrefDadPathFU = RpTransfer.rpU.GetChildNdAttr(mobjDocDefElement, "content/area[@name='file_reference']/element[@name='reference']", "dad-path")
		End Get
	End Property
	Public ReadOnly Property ViewOf() As String
		Get
			ViewOf = RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "view-of")
		End Get
	End Property
	Public ReadOnly Property Pseudo() As String
		Get
			Pseudo = Trim(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "pseudo"))
		End Get
	End Property
	Public ReadOnly Property HasLblCoversion() As Boolean
		Get
			If Trim(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "label-conversion")) <> "" Then HasLblCoversion = True
		End Get
	End Property

	Public ReadOnly Property SchemasBrimeriaFormOff() As Boolean
		Get
			SchemasBrimeriaFormOff = RpTransfer.rpU.ConvertToBoolean(RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "schemas"), "brimeria-form-off", False))
		End Get
	End Property

	Public ReadOnly Property SchemasBrimeriaFormLangOff() As Boolean
		Get
			SchemasBrimeriaFormLangOff = RpTransfer.rpU.ConvertToBoolean(RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "schemas"), "brimeria-form-lang-off", False))
		End Get
	End Property
	Public ReadOnly Property SchemasProtocolOn() As Boolean
		Get
			SchemasProtocolOn = RpTransfer.rpU.ConvertToBoolean(RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "schemas"), "protocol-on", False))
		End Get
	End Property
	Public ReadOnly Property SchemasXsdOff() As Boolean
		Get
			Dim lxsdType As String
			lxsdType = SchemasXsdType
			' An absent or empty xsd-type counts as off, as does "none" in any letter case.
			If lxsdType = "" OrElse lxsdType = "none" Then
				SchemasXsdOff = True
			Else
				SchemasXsdOff = False
			End If

		End Get
	End Property
	Public ReadOnly Property SchemasXsdType() As String
		Get
			SchemasXsdType = RpTransfer.rpU.GetWordValue(RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "schemas"), "xsd-type", False)

		End Get
	End Property

	Public ReadOnly Property SchemasXsdTypeCreation() As String
		Get
			SchemasXsdTypeCreation = SchemasXsdType
			' And evaluates both sides, so both properties are always read. For example,
			' protocol-on true with no xsd-type gives "no-meta", while xsd-type "x" gives "x"
			' whatever the protocol setting.
			If SchemasProtocolOn And SchemasXsdOff Then SchemasXsdTypeCreation = "no-meta"

		End Get
	End Property

	Public ReadOnly Property OpenLock() As String
		Get
			OpenLock = RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "open-lock")
		End Get
	End Property
	Public ReadOnly Property DBName() As String
		Get
			' A definition that is a view of another document uses that document's database name;
			' otherwise it uses its own Name.
			If ViewOf = "" Then
				DBName = Name
			Else
				DBName = ViewOf
			End If

		End Get
	End Property

	Public ReadOnly Property ToolLevel() As String
		Get
			ToolLevel = RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "tool-level")

		End Get
	End Property
	Public ReadOnly Property Table() As String
		Get

			' The raw child text is tested here, but Short_Renamed returns "" when mblnWasSet is
			' False, so the first branch can still give an empty table name.
			If RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "short") <> "" Then
				Table = Short_Renamed
			Else
				' Otherwise looks up, relative to this element, the final-document reference whose
				' name child equals this document's Name, and uses its "short" text.
				Table = RpTransfer.rpU.GetChildNdText(mobjDocDefElement.selectSingleNode(RpTransfer.rXdU.XdsFinalDocRef & "[name='" & Name & "']"), "short")
			End If

		End Get

	End Property
	Public ReadOnly Property ToolSection() As String
		Get
			ToolSection = RpTransfer.rpU.GetChildNdText(mobjDocDefElement, "tool-section")

		End Get
	End Property
	Public Property FormScripts() As String
		Get
			FormScripts = mstrScripts

		End Get
		Set(ByVal Value As String)

			mstrScripts = Value

		End Set
	End Property
	Public ReadOnly Property IsTheSameAsPrevRl() As Boolean
		Get

			' Each early exit keeps the default False: the result is True only when the element
			' exists, it carries a "the-same-in-role" attribute (MSXML returns Null when it is
			' absent) and the optimisation setting is not disabled; the attribute's value is not
			' examined.
			If mobjDocDefElement Is Nothing Then Exit Property
			If IsDBNull(mobjDocDefElement.getAttribute("the-same-in-role")) Then Exit Property
			If RpTransfer.rpSettings.AppSettings.PagesDoNotUseOptimz Then Exit Property
			IsTheSameAsPrevRl = True

		End Get
	End Property
	Public ReadOnly Property RpError() As CError

		Get

			RpError = mobjError

		End Get
	End Property
	Public Function SaveHTMLReadTempDoc() As Boolean
		'Saves itself as a document from HTML template
		If Not mobjDatHReadTemp.Save("", "", "", 0, "", False) Then
			' The template's error is copied into this object's error so that callers can read it
			' through RpError; the function then returns False.
			mobjError.AdoptContent(mobjDatHReadTemp.RpError)
			Exit Function
		End If

		SaveHTMLReadTempDoc = True

	End Function

	Public Function SaveHTMLReadLangTempDocs() As Boolean
		'Saves the read templates of the document's languages.

		SaveHTMLReadLangTempDocs = False
		Dim llngIndex As Long

		' Templates are saved in order and the loop stops at the first failure, so earlier
		' templates stay saved while later ones are not attempted.
		For llngIndex = 0 To UBound(mobjDatHRLngTemps)

			If Not mobjDatHRLngTemps(llngIndex).Save("", "", "", 0, "", False) Then
				mobjError.AdoptContent(mobjDatHRLngTemps(llngIndex).RpError)
				Exit Function
			End If

		Next

		SaveHTMLReadLangTempDocs = True

	End Function

	Public Function GetDocLangs() As String()
		'Returns array of current langs for document doc-type.
		'=====================================================
		Dim lstrLangs(-1) As String
		Dim llngIndex As Long = 0
		Dim lobjLangsXML As MSXML2.IXMLDOMNodeList
		Dim lobjLangXML As MSXML2.IXMLDOMElement

		lobjLangsXML = mobjDocDefElement.selectNodes("lang[@code[.!='']]")
		' ReDim with the upper bound equal to the node count gives count + 1 slots; slot 0 holds
		' the default customer language and the codes follow. For example, codes "de" and "fr"
		' give {default, "de", "fr"}, and a code that equals the default is not removed.
		ReDim Preserve lstrLangs(lobjLangsXML.length)
		lstrLangs(0) = RpTransfer.rpSettings.AppSettings.BasicCustomerDefaultLang

		For Each lobjLangXML In lobjLangsXML
			llngIndex = llngIndex + 1
			lstrLangs(llngIndex) = lobjLangXML.getAttribute("code")
		Next

		GetDocLangs = lstrLangs

	End Function

	Public Function GetAppMappNdList(ByRef strApplication As String) As MSXML2.IXMLDOMNodeList
		' The application name is placed unescaped between single quotes in the XPath predicate,
		' so it must not contain a single quote; the ByRef argument is not modified.
		GetAppMappNdList = _
		mobjDocDefElement.selectNodes("mapp-to-app[@application='" & strApplication & "']")
	End Function

End Class
