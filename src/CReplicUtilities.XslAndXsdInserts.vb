Option Compare Text
Option Strict Off
Option Explicit On

Imports MSXML2
Imports VB = Microsoft.VisualBasic
Imports System.Web

Partial Friend Class CReplicUtilities
	
	'=========================================
	' Remark: inserts a "xsl:param" Element into "objIntoElem" as first child of "objIntoElem" if blnAsFirstChild=True
	'      if not blnAsFirstChild, then as last child
	'      if blnCheckNameDuplicity=True, then an existing xsl:variable or xsl:param child with the same name is returned instead
	' The new Element will have attributes:
	'      "name"=strName (may be empty string)
	'      "select"=strSelect (if not empty string)
	'
	Function InsertXSLParam(ByRef objIntoElem As IXMLDOMElement, ByRef strName As String, Optional ByRef strSelect As String = "", Optional ByRef blnAsFirstChild As Boolean = False, Optional ByRef blnCheckNameDuplicity As Boolean = False) As IXMLDOMElement
		
        ' Without the duplicity check a new xsl:param is always added, even if a child with the
        ' same name already exists.
        If blnCheckNameDuplicity Then
            If objIntoElem Is Nothing Then
                Exit Function
            End If
            ' The name goes inside single quotes in this XPath, so a name holding an apostrophe
            ' does not match as written. The test uses local-name(), so a variable or param child
            ' under any prefix counts as a duplicate, and only direct children are searched.
            InsertXSLParam = objIntoElem.selectSingleNode("*[@name='" & strName & "' and (local-name()='variable' or local-name()='param')]")
            If InsertXSLParam Is Nothing Then
                InsertXSLParam = InsertElm(objIntoElem, "xsl:param", blnAsFirstChild, Nothing, "", False)
            End If
        Else
            InsertXSLParam = InsertElm(objIntoElem, "xsl:param", blnAsFirstChild, Nothing, "", False)
        End If
        ' InsertElm can return Nothing, in which case no attributes are set and Nothing is
        ' returned.
        If InsertXSLParam Is Nothing Then
            Exit Function
        End If
        ' The name is written even when strName is empty, so the element then carries name="".
        ' When an existing element was found above, its name is rewritten with the same value.
        SetAttribute(InsertXSLParam, "name", strName, "")
        ' An empty strSelect leaves any select already on a reused variable or param unchanged.
        If Not (strSelect = "") Then
            SetAttribute(InsertXSLParam, "select", strSelect, "")
        End If
	End Function
	
	
	'--------------------------------------------------------
	' Remark: inserts a 'xsl:with-param' Element into "objIntoElem" as first child of "objIntoElem" if "blnAsFirstChild" is True
	'      if not, the new Element is inserted as last child
	'      "blnParamAsTxtNode": if True, then the xsl:with-param will have the parameter value as text child of the Node, not as "select" Attribute
	' The new Element will have attributes:
	'      "name"=strName (may be empty string)
	'      "select"=strValue (if not empty string and blnParamAsTxtNode=False)
	Function InsertXSLWithParam(ByRef objIntoElem As IXMLDOMElement, ByRef strName As String, ByRef strValue As String, Optional ByRef blnAsFirstChild As Boolean = False, Optional ByRef blnParamAsTxtNode As Boolean = False) As IXMLDOMElement
		InsertXSLWithParam = InsertElm(objIntoElem, "xsl:with-param", blnAsFirstChild, Nothing, "", False)
        SetAttribute(InsertXSLWithParam, "name", strName, "")
        ' The value goes either into select or into the element text, never both. An empty value
        ' produces neither.
        If (strValue <> "") And (Not blnParamAsTxtNode) Then
            SetAttribute(InsertXSLWithParam, "select", strValue, "")
        End If
        If (strValue <> "") And blnParamAsTxtNode Then
            ' Setting text replaces all child nodes of the new element with a single text node.
            InsertXSLWithParam.text = strValue
        End If
	End Function
	
	'------------------
	' Remark: inserts a "xsl:value-of"Element into "objIntoElem" at the END of the Children of "objIntoElem" or as the fitst Child, if blnAsFirstChild=True;
	' The new Element will have attributes:
	'      "select"=strSelect
	Function InsertXSLValueOf(ByRef objIntoElem As IXMLDOMElement, ByRef strSelect As String, Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSLValueOf = InsertElm(objIntoElem, "xsl:value-of", blnAsFirstChild, Nothing, "", False)
        If InsertXSLValueOf Is Nothing Then
            Exit Function
        End If
        SetAttribute(InsertXSLValueOf, "select", strSelect, "")
    End Function
	
	'-------------------------
	' Remark: inserts a "xsl:if"Element into "objIntoElem" at the END of the Children of "objIntoElem" or as the first Child, if blnAsFirstChild=True;
	' If objBeforeElm is defined, it is used as reference object when inserting
	' The new Element will have attributes:
	'      "test"=strTest
	Function InsertXSLIf(ByRef objIntoElem As IXMLDOMElement, ByRef strTest As String, Optional ByRef blnAsFirstChild As Boolean = False, Optional ByRef objBeforeElm As IXMLDOMElement = Nothing) As IXMLDOMElement
            ' A non-Nothing objBeforeElm is passed through as the reference node for the
            ' insertion.
            InsertXSLIf = InsertElm(objIntoElem, "xsl:if", blnAsFirstChild, objBeforeElm, "", False)
            If InsertXSLIf Is Nothing Then
                Exit Function
            End If
            SetAttribute(InsertXSLIf, "test", strTest, "")
    End Function
	
	'=========================================
	' Remark: inserts a "xsl:when"Element into objIntoChooseElem which MUST be a "xsl:choose" Element (or a "xsl:when" Element of it)
	'   when blnAsFirstChild=False(Default), the new "xsl:when"Element is inserted immediately before the "xsl:otherwise" Element if existing, or at the end
	'   when blnAsFirstChild=True, it is inserted as the first child
	' The new Element will have attributes:
	'      "test"=strTest
	Function InsertXSLWhen(ByRef objIntoChooseElem As IXMLDOMElement, ByRef strTest As String, Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
		
		Dim objOtherwiseElem As IXMLDOMElement
		Dim ChoElem As IXMLDOMElement

		ChoElem = objIntoChooseElem
		InsertXSLWhen = Nothing
        If ChoElem Is Nothing Then
            Exit Function
        End If
		
        ' With Option Compare Text this comparison ignores case, and so does the xsl:choose test
        ' below. A xsl:when is accepted in place of its parent so that a caller can pass a sibling
        ' of the new branch.
        If ChoElem.nodeName = "xsl:when" Then
            ChoElem = ChoElem.parentNode
        End If
		' Anything other than xsl:choose, including a xsl:when whose parent is not a choose,
		' returns Nothing and inserts nothing.
		If Not (ChoElem.nodeName = "xsl:choose") Then
			Exit Function
		End If
		
		' The otherwise element is looked up before the new xsl:when exists. The match is by local
		' name, so an otherwise child under any prefix counts.
		objOtherwiseElem = ChoElem.selectSingleNode("*[local-name()='otherwise']")
		InsertXSLWhen = InsertElm(ChoElem, "xsl:when", blnAsFirstChild, Nothing, "", False)
		' When blnAsFirstChild is True the new branch stays first, even ahead of any existing
		' xsl:when.
		If Not blnAsFirstChild And (objOtherwiseElem IsNot Nothing) Then
            ' The new xsl:when is already a child of the choose here, so insertBefore moves it
            ' rather than adding a copy. Example: with children when, when, otherwise, the new
            ' node first lands after otherwise and then moves to the third position.
            ChoElem.insertBefore(InsertXSLWhen, objOtherwiseElem)
        End If
        SetAttribute(InsertXSLWhen, "test", strTest, "")
    End Function
	
	'-------------------------
	' Remark: inserts a xsl:for-each"Element into "objIntoElem" at the END of the Child Nodes of "objIntoElem" or as the fitst Child, if blnAsFirstChild=True;
	' The new Element will have attributes:
	'      "select"=strSelect
	Function InsertXSLForEach(ByRef objIntoElem As IXMLDOMElement, Optional ByRef strSelect As String = "", Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSLForEach = InsertElm(objIntoElem, "xsl:for-each", blnAsFirstChild, Nothing, "", False)
        If InsertXSLForEach Is Nothing Then
            Exit Function
        End If
        ' An empty strSelect leaves the for-each without a select attribute, so the caller must
        ' add one later.
        If Not (strSelect = "") Then
            SetAttribute(InsertXSLForEach, "select", strSelect, "")
        End If
    End Function
	
	
	
	'-------------------------
	' Remark: inserts a xsl:element"Element into "objIntoElem" at the END of the Child Nodes of "objIntoElem" or as the fitst Child, if blnAsFirstChild=True;
	' The new Element will have attributes:
	'      "name"=strName
	Function InsertXSLElement(ByRef objIntoElem As IXMLDOMElement, Optional ByRef strName As String = "", Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSLElement = InsertElm(objIntoElem, "xsl:element", blnAsFirstChild, Nothing, "", False)
        If InsertXSLElement Is Nothing Then
            Exit Function
        End If
        ' An empty strName leaves no name attribute on the xsl:element.
        If Not (strName = "") Then
            SetAttribute(InsertXSLElement, "name", strName, "")
        End If
    End Function
	
	
	
	'-------------------------
	' Remark: inserts a xsl:attribute"Element into "objIntoElem" at the END of the Child Nodes of "objIntoElem" or as the fitst Child, if blnAsFirstChild=True;
	' The new Element will have attributes:
	'      "name"=strName
	Function InsertXSLAttribute(ByRef objIntoElem As IXMLDOMElement, Optional ByRef strName As String = "", Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSLAttribute = InsertElm(objIntoElem, "xsl:attribute", blnAsFirstChild, Nothing, "", False)
        If InsertXSLAttribute Is Nothing Then
            Exit Function
        End If
        ' An empty strName leaves no name attribute on the xsl:attribute.
        If Not (strName = "") Then
            SetAttribute(InsertXSLAttribute, "name", strName, "")
        End If
    End Function
	
	'------------------
    ' Remark: inserts a "xsd:attribute"Element into "objIntoElem" at the END of the Children of "objIntoElem" or as the fitst Child, if blnAsFirstChild=True;
    ' The new Element will have attributes:
    '      "name"="strName"
    '      "type"="strType"
    '      "ref"="strRef" Only if strName="" And strType=""
    '      "use"="strUse"
    '      "default"="strDefault"
    Function InsertXSDAttribute(ByRef objIntoElem As IXMLDOMElement, Optional ByRef strName As String = "", Optional ByRef strType As String = "", Optional ByRef strRef As String = "", Optional ByRef strUse As String = "", Optional ByRef strDefault As String = "", Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSDAttribute = InsertElm(objIntoElem, "xsd:attribute", blnAsFirstChild, Nothing, "", False)
        If InsertXSDAttribute Is Nothing Then
            Exit Function
        End If
        If Not (strName = "") Then
            InsertXSDAttribute.setAttribute("name", strName)
        End If
        If Not (strType = "") Then
            InsertXSDAttribute.setAttribute("type", strType)
        End If
        ' XSD does not allow ref together with name or type on an attribute declaration. Any
        ' non-empty strName or strType therefore makes strRef silently ignored.
        If Not (strRef = "") And (strName = "") And (strType = "") Then
            InsertXSDAttribute.setAttribute("ref", strRef)
        End If
        If Not (strUse = "") Then
            InsertXSDAttribute.setAttribute("use", strUse)
        End If
        If Not (strDefault = "") Then
            InsertXSDAttribute.setAttribute("default", strDefault)
        End If

    End Function

    '------------------
    ' Remark: inserts a "xsd:element"Element into "objIntoElem" at the END of the Children of "objIntoElem" or as the first Child, if blnAsFirstChild=True;
    ' The new Element will have attributes:
    '      "name"="strName"
    '      "type"="strType"
    '      "ref"="strRef" Only if strName="" And strType=""
    '      "minOccurs"="strMinOccurs
    '      "maxOccurs"="strMaxOccurs
    Function InsertXSDElement(ByRef objIntoElem As IXMLDOMElement, Optional ByRef strName As String = "", Optional ByRef strType As String = "", Optional ByRef strRef As String = "", Optional ByRef strMinOccurs As String = "", Optional ByRef strMaxOccurs As String = "", Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSDElement = InsertElm(objIntoElem, "xsd:element", blnAsFirstChild, Nothing, "", False)
        If InsertXSDElement Is Nothing Then
            Exit Function
        End If
        If Not (strName = "") Then
            InsertXSDElement.setAttribute("name", strName)
        End If
        If Not (strType = "") Then
            InsertXSDElement.setAttribute("type", strType)
        End If
        ' Same rule as for attributes: ref is written only when both name and type are empty,
        ' otherwise strRef is dropped without notice.
        If Not (strRef = "") And (strName = "") And (strType = "") Then
            InsertXSDElement.setAttribute("ref", strRef)
        End If
        ' Occurrence values are copied as given and are not checked for being numbers or
        ' "unbounded".
        If Not (strMinOccurs = "") Then
            InsertXSDElement.setAttribute("minOccurs", strMinOccurs)
        End If
        If Not (strMaxOccurs = "") Then
            InsertXSDElement.setAttribute("maxOccurs", strMaxOccurs)
        End If
    End Function

    '------------------
    ' Remark: inserts a "xsd:extension"Element into "objIntoElem" at the END of the Children of "objIntoElem" or as the fitst Child, if blnAsFirstChild=True;
    ' The new Element will have attributes:
    '      "base"="strBase"
    Function InsertXSDExtension(ByRef objIntoElem As IXMLDOMElement, Optional ByRef strBase As String = "", Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSDExtension = InsertElm(objIntoElem, "xsd:extension", blnAsFirstChild, Nothing, "", False)
        If InsertXSDExtension Is Nothing Then
            Exit Function
        End If
        ' An empty strBase leaves the extension without a base attribute.
        If Not (strBase = "") Then
            InsertXSDExtension.setAttribute("base", strBase)
        End If
    End Function
  
    '------------------
    ' Remark: inserts a  "xsd:complexContent" Element into "objUseElem" at the END of the Children of "objUseElem" or as the fitst Child, if blnAsFirstChild=True;
    ' The new Elements will have attributes:
    '      "mixed"="strMixed"
    Function InsertXSDComplexContent(ByRef objUseElem As IXMLDOMElement, Optional ByRef strMixed As String = "", Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSDComplexContent = InsertElm(objUseElem, "xsd:complexContent", blnAsFirstChild, Nothing, "", False)
        If InsertXSDComplexContent Is Nothing Then
            Exit Function
        End If
        ' The mixed value is copied verbatim, with no check that it is "true" or "false".
        If Not (strMixed = "") Then
            InsertXSDComplexContent.setAttribute("mixed", strMixed)
        End If
    End Function

    '------------------
    ' Remark: inserts a  "xsd:annotation>xsd:documentation" Element into "objIntoElem" at the END of the Children of "objIntoElem" or as the fitst Child, if blnAsFirstChild=True;
    ' with xsd:documentation having a text node with the strDocumentationText
    ' and if strDocumentationText2 is not empty string, then adds this strDocumentationText2 to a new xsd:documentation Element
    Function InsertXSDAnnotWithDocumentation(ByRef objIntoElem As IXMLDOMElement, ByRef strDocumentationText As String, Optional ByRef blnAsFirstChild As Boolean = False, Optional ByRef strDocumentationText2 As String = "") As IXMLDOMElement
        Dim objDocumentationElem As IXMLDOMElement
        Dim objAnnotElem As IXMLDOMElement

        objAnnotElem = InsertElm(objIntoElem, "xsd:annotation", blnAsFirstChild, Nothing, "", False)
        ' The documentation element is always appended as the last child of the new annotation,
        ' whatever blnAsFirstChild says.
        objDocumentationElem = InsertElm(objAnnotElem, "xsd:documentation", False, Nothing, "", False)
        ' The function returns the first xsd:documentation element even when a second one is added
        ' below.
        InsertXSDAnnotWithDocumentation = objDocumentationElem
        If objDocumentationElem Is Nothing Then
            Exit Function
        End If
        If Not (strDocumentationText = "") Then
            ' An empty first text still leaves an empty xsd:documentation element in the
            ' annotation.
            ApndTextNd(objDocumentationElem, strDocumentationText)
        End If
        If Not (strDocumentationText2 = "") Then
            ' The second text gets its own xsd:documentation sibling inside the same annotation
            ' and is never appended to the first.
            objDocumentationElem = InsertElm(objAnnotElem, "xsd:documentation", False, Nothing, "", False)
            ApndTextNd(objDocumentationElem, strDocumentationText2)
        End If
    End Function

    '------------------
    ' Remark: inserts a complexType Element; If blnAsRootDefNode=True, then inserts as a 'xsd:complexType' Element into the document Element of the DOM that owns objUseElem
    '    if not blnAsRootDefNode then inserts into objUseElem: after all Children of objUseElem unless blnAsFirstChild=True, in which case will be inserted as the first Child
    ' The new Elements will have attribute:
    '      "name"="strName" only if strName<>""
    Function InsertXSDComplexType(ByRef objUseElem As IXMLDOMElement, Optional ByRef strName As String = "", Optional ByRef blnAsRootDefNode As Boolean = False, Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        Dim objDocument As IXMLDOMDocument
        Dim objSchemaElem As IXMLDOMElement

        InsertXSDComplexType = Nothing
        If blnAsRootDefNode Then
            If objUseElem Is Nothing Then
                Exit Function
            End If
            objDocument = objUseElem.ownerDocument
            objSchemaElem = objDocument.documentElement
            ' In root mode the position of objUseElem is ignored. The type always goes directly
            ' under the document element, and blnAsFirstChild applies to that element's children.
            InsertXSDComplexType = InsertElm(objSchemaElem, "xsd:complexType", blnAsFirstChild, Nothing, "", False)
            objDocument.documentElement = objSchemaElem
        Else
            InsertXSDComplexType = InsertElm(objUseElem, "xsd:complexType", blnAsFirstChild, Nothing, "", False)
        End If
        If Not (strName = "") Then
            InsertXSDComplexType.setAttribute("name", strName)
        End If
    End Function
    '------------------
    ' Remark: inserts a  "xsd:restriction" Element into "objIntoElem" at the END of the Children of "objIntoElem" or as the fitst Child, if blnAsFirstChild=True;
    ' The new Elements will have attributes:
    '      "base"="strBase"
    Function InsertXSDRestriction(ByRef objIntoElem As IXMLDOMElement, Optional ByRef strBase As String = "", Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSDRestriction = InsertElm(objIntoElem, "xsd:restriction", blnAsFirstChild, Nothing, "", False)
        If InsertXSDRestriction Is Nothing Then
            Exit Function
        End If
        ' An empty strBase leaves the restriction without a base attribute.
        If Not (strBase = "") Then
            InsertXSDRestriction.setAttribute("base", strBase)
        End If
    End Function

    '------------------
    ' Remark: inserts an Fasset Element into "objIntoElem" at the END of the Children of "objIntoElem" or as the fitst Child, if blnAsFirstChild=True;
    '   strFassetTypeLocal: the local name of the XSD Element,; must be one of values:
    '       "maxExclusive","maxInclusive","maxLength","minLength","minInclusive","minExclusive",
    '      "enumeration","fractionDigits","totalDigits","length","pattern","whiteSpace","minLength","maxLength"
    ' The new Elements will have attributes:
    '      "value"="strValue"
    '   strValue: the value of the value Attribute if strValue is not empty string
    Function InsertXSDFasset(ByRef objIntoElem As IXMLDOMElement, ByVal strFassetTypeLocal As String, Optional ByRef strValue As String = "", Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        ' must be one of values:
        '      "maxExclusive","maxInclusive","maxLength","minLength","minInclusive","minExclusive",
        '      "enumeration","fractionDigits","totalDigits","length","pattern","whiteSpace","minLength","maxLength"

        If strFassetTypeLocal = "" Then
            InsertXSDFasset = Nothing
            Exit Function
        End If
        ' Only an empty local name is refused. Any other text is prefixed with "xsd:" without
        ' checking it against the facet list above.
        InsertXSDFasset = InsertElm(objIntoElem, "xsd:" + strFassetTypeLocal, blnAsFirstChild, Nothing, "", False)
        If InsertXSDFasset Is Nothing Then
            Exit Function
        End If
        ' Without a value the facet element is still inserted, but with no value attribute.
        If strValue <> "" Then
            InsertXSDFasset.setAttribute("value", strValue)
        End If
    End Function

    '------------------
    ' Remark: inserts an "xsd:simpleContent" Element into "objUseElem" at the END of the Children of "objUseElem" or as the fitst Child, if blnAsFirstChild=True;
    '	The new Elements will not have attributes
    Function InsertXSDSimpleContent(ByRef objUseElem As IXMLDOMElement, Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSDSimpleContent = InsertElm(objUseElem, "xsd:simpleContent", blnAsFirstChild, Nothing, "", False)
        If InsertXSDSimpleContent Is Nothing Then
            Exit Function
        End If
    End Function
 
    '------------------
    ' Remark: inserts a simpleType Element; If blnAsRootDefNode=True, then inserts as a 'xsd:simpleType' Element into the document Element of the DOM that owns objUseElem
    '    if not blnAsRootDefNode then inserts into objUseElem: after all Children of objUseElem unless blnAsFirstChild=True, in which case will be inserted as the first Child
    ' The new Elements will have attribute:
    '      "name"="strName" only if strName<>""
    Function InsertXSDSimpleType(ByRef objUseElem As IXMLDOMElement, Optional ByRef strName As String = "", Optional ByRef blnAsRootDefNode As Boolean = False, Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        Dim objDocument As IXMLDOMDocument
        Dim objSchemaElem As IXMLDOMElement

        InsertXSDSimpleType = Nothing
        If blnAsRootDefNode Then
            If objUseElem Is Nothing Then
                Exit Function
            End If
            objDocument = objUseElem.ownerDocument
            objSchemaElem = objDocument.documentElement
            ' As for complexType: in root mode the new type is placed under the document element,
            ' not under objUseElem.
            InsertXSDSimpleType = InsertElm(objSchemaElem, "xsd:simpleType", blnAsFirstChild, Nothing, "", False)
            objDocument.documentElement = objSchemaElem
        Else
            InsertXSDSimpleType = InsertElm(objUseElem, "xsd:simpleType", blnAsFirstChild, Nothing, "", False)
        End If
        If Not (strName = "") Then
            InsertXSDSimpleType.setAttribute("name", strName)
        End If
    End Function

    '------------------
    ' Remark: inserts an "xsd:sequence" Element into "objIntoElem" at the END of the Children of "objIntoElem" or as the fitst Child, if blnAsFirstChild=True;
    ' The new Elements will have attributes:
    '      "minOccurs"="strMinOccurs
    '      "maxOccurs"="strMaxOccurs
    Function InsertXSDSequence(ByRef objIntoElem As IXMLDOMElement, Optional ByRef strMinOccurs As String = "", Optional ByRef strMaxOccurs As String = "", Optional ByRef blnAsFirstChild As Boolean = False) As IXMLDOMElement
        InsertXSDSequence = InsertElm(objIntoElem, "xsd:sequence", blnAsFirstChild, Nothing, "", False)
        If InsertXSDSequence Is Nothing Then
            Exit Function
        End If
        ' As for xsd:element, minOccurs and maxOccurs are written verbatim and only when
        ' non-empty.
        If Not (strMinOccurs = "") Then
            InsertXSDSequence.setAttribute("minOccurs", strMinOccurs)
        End If
        If Not (strMaxOccurs = "") Then
            InsertXSDSequence.setAttribute("maxOccurs", strMaxOccurs)
        End If
    End Function
 

    '=========================================
    ' Complements the objElm Element by the attribute strAttrNm
    ' Only if the Attribute strAttrNm does not exist, it is added with the value strInit
    
    Public Function ComplOneElemAtt(ByRef objElm As IXMLDOMElement, _
                                  ByRef strAttrNm As String, _
                                  Optional ByRef strInit As String = "") As Object
        
        ' The result is always Nothing, so callers can rely only on the side effect on objElm.
        ComplOneElemAtt = Nothing
        ' MSXML getAttribute returns Null for a missing attribute, which arrives here as DBNull.
        ' An attribute that exists with an empty value is therefore kept, not overwritten.
        If IsDBNull(objElm.getAttribute(strAttrNm)) Then
            objElm.setAttribute(strAttrNm, strInit)
        End If
    End Function


  	' End region Insert and Complemet Nodes and Elements
  



End Class
