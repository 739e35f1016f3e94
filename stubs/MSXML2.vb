' Stands in for the MSXML 6 COM library (namespace MSXML2: DOMDocument60, IXMLDOMNode, IXMLDOMElement, ...,
' XMLHTTP60), which can't be had here. Only the members the program uses, as classes over System.Xml,
' System.Xml.XPath, System.Xml.Xsl and System.Net: the parsing, XPath, XSLT and HTTP work is theirs.
Imports System.IO
Imports System.Net
Imports System.Runtime.CompilerServices
Imports System.Text
Imports System.Xml
Imports System.Xml.Xsl

Namespace Global.MSXML2

    ' node types as MSXML numbers them (the same numbers as System.Xml.XmlNodeType 1-12)
    Public Enum DOMNodeType
        NODE_INVALID = 0
        NODE_ELEMENT = 1
        NODE_ATTRIBUTE = 2
        NODE_TEXT = 3
        NODE_CDATA_SECTION = 4
        NODE_ENTITY_REFERENCE = 5
        NODE_ENTITY = 6
        NODE_PROCESSING_INSTRUCTION = 7
        NODE_COMMENT = 8
        NODE_DOCUMENT = 9
        NODE_DOCUMENT_TYPE = 10
        NODE_DOCUMENT_FRAGMENT = 11
        NODE_NOTATION = 12
    End Enum

    ''' <summary>A node; one wrapper object per underlying XmlNode, so that callers can compare with Is.</summary>
    Public Class IXMLDOMNode

        Private Shared mobjWrappers As New ConditionalWeakTable(Of XmlNode, IXMLDOMNode)
        Friend mobjNode As XmlNode

        Protected Sub New(ByVal objNode As XmlNode)
            mobjNode = objNode
        End Sub

        ' the wrapper of an XmlNode (Nothing for Nothing), made once
        Friend Shared Function Wrap(ByVal objNode As XmlNode) As IXMLDOMNode
            Dim objWrapper As IXMLDOMNode = Nothing
            If objNode Is Nothing Then Return Nothing
            SyncLock mobjWrappers
                If mobjWrappers.TryGetValue(objNode, objWrapper) Then Return objWrapper
                Select Case objNode.NodeType
                    Case XmlNodeType.Element
                        objWrapper = New IXMLDOMElement(objNode)
                    Case XmlNodeType.Attribute
                        objWrapper = New IXMLDOMAttribute(objNode)
                    Case XmlNodeType.Document
                        objWrapper = New DOMDocument60(CType(objNode, XmlDocument))
                    Case Else
                        objWrapper = New IXMLDOMNode(objNode)
                End Select
                mobjWrappers.Add(objNode, objWrapper)
            End SyncLock
            Return objWrapper
        End Function

        Friend Shared Sub Register(ByVal objNode As XmlNode, ByVal objWrapper As IXMLDOMNode)
            SyncLock mobjWrappers
                mobjWrappers.Remove(objNode)
                mobjWrappers.Add(objNode, objWrapper)
            End SyncLock
        End Sub

        ' the XmlNode behind a wrapper
        Friend Shared Function Unwrap(ByVal objNode As Object) As XmlNode
            If objNode Is Nothing Then Return Nothing
            Return CType(objNode, IXMLDOMNode).mobjNode
        End Function

        ' the XmlDocument the node belongs to (the document itself for a document)
        Friend ReadOnly Property XmlDoc() As XmlDocument
            Get
                If TypeOf mobjNode Is XmlDocument Then Return CType(mobjNode, XmlDocument)
                Return mobjNode.OwnerDocument
            End Get
        End Property

        ' the wrapping document, holder of the properties (SelectionNamespaces...)
        Friend ReadOnly Property DomDoc() As IXMLDOMDocument
            Get
                Return CType(Wrap(XmlDoc), IXMLDOMDocument)
            End Get
        End Property

        Public ReadOnly Property nodeName() As String
            Get
                Return mobjNode.Name
            End Get
        End Property

        Public ReadOnly Property baseName() As String
            Get
                Return mobjNode.LocalName
            End Get
        End Property

        Public ReadOnly Property prefix() As String
            Get
                Return mobjNode.Prefix
            End Get
        End Property

        Public ReadOnly Property namespaceURI() As String
            Get
                Return mobjNode.NamespaceURI
            End Get
        End Property

        Public ReadOnly Property nodeType() As DOMNodeType
            Get
                Select Case mobjNode.NodeType
                    Case XmlNodeType.Whitespace, XmlNodeType.SignificantWhitespace
                        Return DOMNodeType.NODE_TEXT
                    Case XmlNodeType.XmlDeclaration
                        Return DOMNodeType.NODE_PROCESSING_INSTRUCTION
                    Case Else
                        Return CType(mobjNode.NodeType, DOMNodeType)
                End Select
            End Get
        End Property

        ' all descendant text; setting replaces the children by one text node
        Public Property text() As String
            Get
                Return mobjNode.InnerText
            End Get
            Set(ByVal value As String)
                mobjNode.InnerText = value
            End Set
        End Property

        ' the node's markup
        Public ReadOnly Property xml() As String
            Get
                Return mobjNode.OuterXml
            End Get
        End Property

        ' Null for elements and documents, as in MSXML
        Public ReadOnly Property nodeValue() As Object
            Get
                If mobjNode.Value Is Nothing Then Return DBNull.Value
                Return mobjNode.Value
            End Get
        End Property

        ' no schema data types are used: the text
        Public ReadOnly Property nodeTypedValue() As Object
            Get
                Return mobjNode.InnerText
            End Get
        End Property

        Public ReadOnly Property parentNode() As IXMLDOMNode
            Get
                Return Wrap(mobjNode.ParentNode)
            End Get
        End Property

        Public ReadOnly Property ownerDocument() As IXMLDOMDocument
            Get
                Return CType(Wrap(mobjNode.OwnerDocument), IXMLDOMDocument)
            End Get
        End Property

        Public ReadOnly Property firstChild() As IXMLDOMNode
            Get
                Return Wrap(mobjNode.FirstChild)
            End Get
        End Property

        Public ReadOnly Property lastChild() As IXMLDOMNode
            Get
                Return Wrap(mobjNode.LastChild)
            End Get
        End Property

        Public ReadOnly Property nextSibling() As IXMLDOMNode
            Get
                Return Wrap(mobjNode.NextSibling)
            End Get
        End Property

        Public ReadOnly Property previousSibling() As IXMLDOMNode
            Get
                Return Wrap(mobjNode.PreviousSibling)
            End Get
        End Property

        Public ReadOnly Property childNodes() As IXMLDOMNodeList
            Get
                Return New IXMLDOMNodeList(mobjNode.ChildNodes)
            End Get
        End Property

        ' Nothing for nodes other than elements
        Public ReadOnly Property attributes() As IXMLDOMNamedNodeMap
            Get
                If mobjNode.Attributes Is Nothing Then Return Nothing
                Return New IXMLDOMNamedNodeMap(mobjNode.Attributes)
            End Get
        End Property

        Public Function hasChildNodes() As Boolean
            Return mobjNode.HasChildNodes
        End Function

        ' a node of another document is moved over, as MSXML allows
        Private Function Adopt(ByVal objNewChild As IXMLDOMNode) As XmlNode
            Dim objNew As XmlNode = objNewChild.mobjNode
            If objNew.OwnerDocument Is XmlDoc Then Return objNew
            If objNew.ParentNode IsNot Nothing Then objNew.ParentNode.RemoveChild(objNew)
            Return XmlDoc.ImportNode(objNew, True)
        End Function

        Public Function appendChild(ByVal newChild As IXMLDOMNode) As IXMLDOMNode
            Return Wrap(mobjNode.AppendChild(Adopt(newChild)))
        End Function

        Public Function insertBefore(ByVal newChild As IXMLDOMNode, ByVal refChild As Object) As IXMLDOMNode
            If TypeOf refChild Is IXMLDOMNode Then
                Return Wrap(mobjNode.InsertBefore(Adopt(newChild), Unwrap(refChild)))
            End If
            Return Wrap(mobjNode.AppendChild(Adopt(newChild)))
        End Function

        Public Function removeChild(ByVal childNode As IXMLDOMNode) As IXMLDOMNode
            Return Wrap(mobjNode.RemoveChild(childNode.mobjNode))
        End Function

        Public Overridable Function cloneNode(ByVal deep As Boolean) As IXMLDOMNode
            Return Wrap(mobjNode.CloneNode(deep))
        End Function

        ' XPath with the prefixes of the document's SelectionNamespaces; Nothing when nothing matches
        Public Function selectSingleNode(ByVal queryString As String) As IXMLDOMNode
            Return Wrap(mobjNode.SelectSingleNode(queryString, DomDoc.NamespaceManager))
        End Function

        ' a snapshot of the matching nodes, so that callers may remove them while going through
        Public Function selectNodes(ByVal queryString As String) As IXMLDOMNodeList
            Dim lstNodes As New List(Of XmlNode)
            For Each objNode As XmlNode In mobjNode.SelectNodes(queryString, DomDoc.NamespaceManager)
                lstNodes.Add(objNode)
            Next
            Return New IXMLDOMNodeList(lstNodes)
        End Function

        ' MSXML names the encoding of its string output "UTF-16" (in the declaration and the html meta element)
        Private Class Utf16Writer
            Inherits StringWriter

            Private Class Utf16Encoding
                Inherits UnicodeEncoding

                Public Overrides ReadOnly Property WebName() As String
                    Get
                        Return "UTF-16"
                    End Get
                End Property
            End Class

            Public Overrides ReadOnly Property Encoding() As Encoding
                Get
                    Return New Utf16Encoding
                End Get
            End Property
        End Class

        ' XSLT 1.0 on this node; the output text
        Public Function transformNode(ByVal stylesheet As IXMLDOMNode) As String
            Dim objXslt As XslCompiledTransform = IXMLDOMDocument.CompileXslt(stylesheet)
            Using objWriter As New Utf16Writer
                objXslt.Transform(mobjNode.CreateNavigator(), Nothing, objWriter)
                Return objWriter.ToString()
            End Using
        End Function

        ' XSLT 1.0 on this node; the result is buffered, then replaces the content of outputObject (a DOMDocument60,
        ' which may be this node's own document)
        Public Sub transformNodeToObject(ByVal stylesheet As IXMLDOMNode, ByVal outputObject As Object)
            Dim objXslt As XslCompiledTransform = IXMLDOMDocument.CompileXslt(stylesheet)
            Dim objResult As New XmlDocument
            Using objBuffer As New MemoryStream
                objXslt.Transform(mobjNode.CreateNavigator(), Nothing, objBuffer)
                objBuffer.Position = 0
                objResult.Load(objBuffer)
            End Using
            If TypeOf objResult.FirstChild Is XmlDeclaration Then objResult.RemoveChild(objResult.FirstChild)
            CType(outputObject, IXMLDOMDocument).ReplaceXmlDoc(objResult, "")
        End Sub

    End Class

    Public Class IXMLDOMAttribute
        Inherits IXMLDOMNode

        Friend Sub New(ByVal objNode As XmlNode)
            MyBase.New(objNode)
        End Sub

        Public ReadOnly Property name() As String
            Get
                Return mobjNode.Name
            End Get
        End Property

        Public Property value() As Object
            Get
                Return mobjNode.Value
            End Get
            Set(ByVal objValue As Object)
                mobjNode.Value = CStr(objValue)
            End Set
        End Property
    End Class

    Public Class IXMLDOMElement
        Inherits IXMLDOMNode

        Friend Sub New(ByVal objNode As XmlNode)
            MyBase.New(objNode)
        End Sub

        Private ReadOnly Property Elm() As XmlElement
            Get
                Return CType(mobjNode, XmlElement)
            End Get
        End Property

        Public ReadOnly Property tagName() As String
            Get
                Return mobjNode.Name
            End Get
        End Property

        ' the value, or DBNull when the attribute is missing
        Public Function getAttribute(ByVal name As String) As Object
            Dim objAttr As XmlAttribute = Elm.GetAttributeNode(name)
            If objAttr Is Nothing Then Return DBNull.Value
            Return objAttr.Value
        End Function

        ' a new prefixed attribute ("i:cnt") takes the namespace its prefix has on the element
        Public Sub setAttribute(ByVal name As String, ByVal value As Object)
            Dim strNs As String = ""
            If name.Contains(":") AndAlso Elm.GetAttributeNode(name) Is Nothing Then strNs = Elm.GetNamespaceOfPrefix(name.Split(":"c)(0))
            If strNs <> "" Then
                Elm.SetAttributeNode(Elm.OwnerDocument.CreateAttribute(name, strNs)).Value = CStr(value)
                Exit Sub
            End If
            Elm.SetAttribute(name, CStr(value))
        End Sub

        Public Sub removeAttribute(ByVal name As String)
            Elm.RemoveAttribute(name)
        End Sub

        Public Function getAttributeNode(ByVal name As String) As IXMLDOMAttribute
            Return CType(Wrap(Elm.GetAttributeNode(name)), IXMLDOMAttribute)
        End Function

        ' the attribute replaced, or Nothing
        Public Function setAttributeNode(ByVal DOMAttribute As IXMLDOMAttribute) As IXMLDOMAttribute
            Dim objAttr As XmlAttribute = CType(DOMAttribute.mobjNode, XmlAttribute)
            If objAttr.OwnerDocument IsNot mobjNode.OwnerDocument Then objAttr = CType(mobjNode.OwnerDocument.ImportNode(objAttr, True), XmlAttribute)
            Return CType(Wrap(Elm.SetAttributeNode(objAttr)), IXMLDOMAttribute)
        End Function

        Public Function removeAttributeNode(ByVal DOMAttribute As IXMLDOMAttribute) As IXMLDOMAttribute
            Return CType(Wrap(Elm.RemoveAttributeNode(CType(DOMAttribute.mobjNode, XmlAttribute))), IXMLDOMAttribute)
        End Function

        Public Function getElementsByTagName(ByVal tagName As String) As IXMLDOMNodeList
            Return New IXMLDOMNodeList(Elm.GetElementsByTagName(tagName))
        End Function
    End Class

    ''' <summary>A list of nodes: length, item(i) (also the default member) and For Each.</summary>
    Public Class IXMLDOMNodeList
        Implements IEnumerable

        Private mobjLive As XmlNodeList
        Private mlstFixed As List(Of XmlNode)

        Friend Sub New(ByVal objNodes As XmlNodeList)
            mobjLive = objNodes
        End Sub

        Friend Sub New(ByVal lstNodes As List(Of XmlNode))
            mlstFixed = lstNodes
        End Sub

        Public ReadOnly Property length() As Integer
            Get
                If mlstFixed IsNot Nothing Then Return mlstFixed.Count
                Return mobjLive.Count
            End Get
        End Property

        ' Nothing outside the list
        Default Public ReadOnly Property item(ByVal index As Integer) As IXMLDOMNode
            Get
                If index < 0 OrElse index >= length Then Return Nothing
                If mlstFixed IsNot Nothing Then Return IXMLDOMNode.Wrap(mlstFixed(index))
                Return IXMLDOMNode.Wrap(mobjLive(index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim lstItems As New List(Of IXMLDOMNode)
            For i As Integer = 0 To length - 1
                lstItems.Add(item(i))
            Next
            Return lstItems.GetEnumerator()
        End Function
    End Class

    ''' <summary>The attributes of an element.</summary>
    Public Class IXMLDOMNamedNodeMap
        Implements IEnumerable

        Private mobjAttrs As XmlAttributeCollection

        Friend Sub New(ByVal objAttrs As XmlAttributeCollection)
            mobjAttrs = objAttrs
        End Sub

        Public ReadOnly Property length() As Integer
            Get
                Return mobjAttrs.Count
            End Get
        End Property

        Default Public ReadOnly Property item(ByVal index As Integer) As IXMLDOMNode
            Get
                If index < 0 OrElse index >= mobjAttrs.Count Then Return Nothing
                Return IXMLDOMNode.Wrap(mobjAttrs(index))
            End Get
        End Property

        Public Function getNamedItem(ByVal name As String) As IXMLDOMNode
            Return IXMLDOMNode.Wrap(mobjAttrs.GetNamedItem(name))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim lstItems As New List(Of IXMLDOMNode)
            For Each objAttr As XmlAttribute In mobjAttrs
                lstItems.Add(IXMLDOMNode.Wrap(objAttr))
            Next
            Return lstItems.GetEnumerator()
        End Function
    End Class

    ''' <summary>The error of the last load / loadXML (errorCode 0 when it went well).</summary>
    Public Class IXMLDOMParseError
        Public errorCode As Integer
        Public reason As String = ""
        Public srcText As String = ""
        Public line As Integer
        Public linepos As Integer
    End Class

    Public Class IXMLDOMDocument
        Inherits IXMLDOMNode

        Friend Sub New(ByVal objDoc As XmlDocument)
            MyBase.New(objDoc)
        End Sub

        Private mobjParseError As New IXMLDOMParseError
        Private mstrUrl As String = ""
        Private mstrSelNamespaces As String = ""
        Private mobjNsMgr As XmlNamespaceManager
        Private mblnAllowDocumentFunction As Boolean
        Private mblnAllowXsltScript As Boolean
        ''' <summary>
        ''' The async flag is stored but never read: load and loadXML always finish parsing before
        ''' they return. In MSXML, async is True by default, so load can return before the document
        ''' is ready unless a caller sets it to False.
        ''' </summary>
        Public async As Boolean = True
        Public resolveExternals As Boolean

        Friend ReadOnly Property Doc() As XmlDocument
            Get
                Return CType(mobjNode, XmlDocument)
            End Get
        End Property

        Public Property documentElement() As IXMLDOMElement
            Get
                Return CType(Wrap(Doc.DocumentElement), IXMLDOMElement)
            End Get
            Set(ByVal value As IXMLDOMElement)
                If Doc.DocumentElement Is value.mobjNode Then Exit Property
                If Doc.DocumentElement IsNot Nothing Then Doc.RemoveChild(Doc.DocumentElement)
                appendChild(value)
            End Set
        End Property

        ' a prefix declared on the document element ("xsl:template") gives the element its namespace
        Public Function createElement(ByVal tagName As String) As IXMLDOMElement
            Dim strNs As String = ""
            If tagName.Contains(":") AndAlso Doc.DocumentElement IsNot Nothing Then strNs = Doc.DocumentElement.GetNamespaceOfPrefix(tagName.Split(":"c)(0))
            If strNs <> "" Then Return CType(Wrap(Doc.CreateElement(tagName, strNs)), IXMLDOMElement)
            Return CType(Wrap(Doc.CreateElement(tagName)), IXMLDOMElement)
        End Function

        Public Function createAttribute(ByVal name As String) As IXMLDOMAttribute
            Return CType(Wrap(Doc.CreateAttribute(name)), IXMLDOMAttribute)
        End Function

        Public Function createTextNode(ByVal data As String) As IXMLDOMNode
            Return Wrap(Doc.CreateTextNode(data))
        End Function

        Public Function createProcessingInstruction(ByVal target As String, ByVal data As String) As IXMLDOMNode
            If target = "xml" Then
                ' the declaration, read by the parser from a tiny document
                Dim objTmp As New XmlDocument
                objTmp.LoadXml("<?xml " & data & "?><x/>")
                Return Wrap(Doc.ImportNode(objTmp.FirstChild, False))
            End If
            Return Wrap(Doc.CreateProcessingInstruction(target, data))
        End Function

        ' type as MSXML numbers it (1 element, 2 attribute, 3 text, 7 processing instruction ...)
        Public Function createNode(ByVal Type As Object, ByVal name As String, ByVal namespaceURI As String) As IXMLDOMNode
            Return Wrap(Doc.CreateNode(CType(CInt(Type), XmlNodeType), name, namespaceURI))
        End Function

        Public ReadOnly Property parseError() As IXMLDOMParseError
            Get
                Return mobjParseError
            End Get
        End Property

        Public ReadOnly Property url() As String
            Get
                Return mstrUrl
            End Get
        End Property

        Public Sub setProperty(ByVal name As String, ByVal value As Object)
            ' Only these four names have any effect. Any other name, such as ProhibitDTD or
            ' SelectionLanguage, is ignored silently here, whereas MSXML raises an error for a
            ' property name it does not know.
            Select Case name
                Case "SelectionNamespaces"
                    mstrSelNamespaces = CStr(value)
                    mobjNsMgr = Nothing
                Case "AllowDocumentFunction"
                    mblnAllowDocumentFunction = CBool(value)
                Case "AllowXsltScript"
                    mblnAllowXsltScript = CBool(value)
                Case "ResolveExternals"
                    resolveExternals = CBool(value)
            End Select
        End Sub

        ' the prefixes of SelectionNamespaces ("xmlns:p='uri' xmlns:q='uri2'")
        Friend ReadOnly Property NamespaceManager() As XmlNamespaceManager
            Get
                If mobjNsMgr Is Nothing Then
                    mobjNsMgr = New XmlNamespaceManager(Doc.NameTable)
                    For Each objMatch As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(mstrSelNamespaces, "xmlns(?::([^\s=]+))?\s*=\s*(['""])(.*?)\2")
                        mobjNsMgr.AddNamespace(objMatch.Groups(1).Value, objMatch.Groups(3).Value)
                    Next
                End If
                Return mobjNsMgr
            End Get
        End Property

        ' puts a freshly parsed XmlDocument in place of the content
        Friend Sub ReplaceXmlDoc(ByVal objDoc As XmlDocument, ByVal strUrl As String)
            mobjNode = objDoc
            Register(objDoc, Me)
            mobjNsMgr = Nothing
            mstrUrl = strUrl
        End Sub

        Private Function ReaderSettings() As XmlReaderSettings
            Dim objSettings As New XmlReaderSettings
            objSettings.CloseInput = True
            ' DTDs are always parsed, and because setProperty ignores ProhibitDTD there is no way
            ' to turn that off. In MSXML 6, ProhibitDTD defaults to True, so a document with a
            ' DOCTYPE fails to load there but loads here.
            objSettings.DtdProcessing = DtdProcessing.Parse
            If resolveExternals Then objSettings.XmlResolver = New XmlUrlResolver Else objSettings.XmlResolver = Nothing
            Return objSettings
        End Function

        ' parses into a new XmlDocument; on failure the document is empty and parseError tells why
        Private Function Parse(ByVal objReader As XmlReader, ByVal strUrl As String, ByVal strSource As String) As Boolean
            Dim objDoc As New XmlDocument
            mobjParseError = New IXMLDOMParseError
            Try
                objDoc.Load(objReader)
                ReplaceXmlDoc(objDoc, strUrl)
                Return True
            Catch ex As Exception
                ' errorCode carries the HResult of the .NET exception, falling back to -1 when
                ' that is 0, rather than the parse error codes MSXML reports. Callers can rely
                ' only on nonzero meaning failure, not on particular values. line and linepos stay
                ' 0 when the exception is not an XmlException.
                mobjParseError.errorCode = ex.HResult
                If mobjParseError.errorCode = 0 Then mobjParseError.errorCode = -1
                mobjParseError.reason = ex.Message
                If TypeOf ex Is XmlException Then
                    mobjParseError.line = CType(ex, XmlException).LineNumber
                    mobjParseError.linepos = CType(ex, XmlException).LinePosition
                    Dim arrLines() As String = Split(Replace(strSource, vbCrLf, vbLf), vbLf)
                    If mobjParseError.line >= 1 AndAlso mobjParseError.line <= arrLines.Length Then mobjParseError.srcText = arrLines(mobjParseError.line - 1)
                End If
                ReplaceXmlDoc(New XmlDocument, "")
                Return False
            Finally
                objReader.Close()
            End Try
        End Function

        Public Function loadXML(ByVal bstrXML As String) As Boolean
            Return Parse(XmlReader.Create(New StringReader(bstrXML), ReaderSettings()), "", bstrXML)
        End Function

        ' a file path (backslashes allowed) or an http(s)/file URL
        Public Function load(ByVal xmlSource As Object) As Boolean
            Dim strSource As String = CStr(xmlSource)
            Dim strText As String = ""
            Try
                If strSource Like "http://*" OrElse strSource Like "https://*" OrElse strSource Like "file:*" Then
                    Return Parse(XmlReader.Create(strSource, ReaderSettings()), strSource, "")
                End If
                Dim strPath As String = Path.GetFullPath(strSource.Replace("\"c, Path.DirectorySeparatorChar))
                strText = File.ReadAllText(strPath)
                Return Parse(XmlReader.Create(New FileStream(strPath, FileMode.Open, FileAccess.Read, FileShare.Read), ReaderSettings(), New Uri(strPath).AbsoluteUri), New Uri(strPath).AbsoluteUri, strText)
            Catch ex As Exception
                mobjParseError = New IXMLDOMParseError
                mobjParseError.errorCode = If(ex.HResult = 0, -1, ex.HResult)
                mobjParseError.reason = ex.Message
                ReplaceXmlDoc(New XmlDocument, "")
                Return False
            End Try
        End Function

        ' writes the document to a file
        Public Sub save(ByVal destination As Object)
            ' as MSXML writes it: not indented, in the encoding of the declaration, UTF-8 without byte order mark
            Dim objSettings As New XmlWriterSettings
            Dim objDecl As XmlDeclaration = TryCast(Doc.FirstChild, XmlDeclaration)
            objSettings.Encoding = New UTF8Encoding(False)
            If objDecl Is Nothing Then
                objSettings.OmitXmlDeclaration = True
            ElseIf objDecl.Encoding <> "" AndAlso Encoding.GetEncoding(objDecl.Encoding).WebName <> "utf-8" Then
                objSettings.Encoding = Encoding.GetEncoding(objDecl.Encoding)
            End If
            Using objWriter As XmlWriter = XmlWriter.Create(CStr(destination).Replace("\"c, Path.DirectorySeparatorChar), objSettings)
                Doc.Save(objWriter)
            End Using
        End Sub

        ' a clone of a document keeps its properties
        Public Overrides Function cloneNode(ByVal deep As Boolean) As IXMLDOMNode
            Dim objClone As IXMLDOMDocument = New DOMDocument60
            objClone.ReplaceXmlDoc(CType(Doc.CloneNode(deep), XmlDocument), mstrUrl)
            objClone.mstrSelNamespaces = mstrSelNamespaces
            objClone.mblnAllowDocumentFunction = mblnAllowDocumentFunction
            objClone.mblnAllowXsltScript = mblnAllowXsltScript
            objClone.resolveExternals = resolveExternals
            Return objClone
        End Function

        ' the stylesheet compiled with document() and script as its document allows
        Friend Shared Function CompileXslt(ByVal stylesheet As IXMLDOMNode) As XslCompiledTransform
            Dim objStyleDoc As IXMLDOMDocument = stylesheet.DomDoc
            Dim objXslt As New XslCompiledTransform
            objXslt.Load(stylesheet.mobjNode, New XsltSettings(objStyleDoc.mblnAllowDocumentFunction, objStyleDoc.mblnAllowXsltScript), New XmlUrlResolver)
            Return objXslt
        End Function

    End Class

    Public Class IXMLDOMDocument2
        Inherits IXMLDOMDocument

        Friend Sub New(ByVal objDoc As XmlDocument)
            MyBase.New(objDoc)
        End Sub
    End Class

    ''' <summary>The MSXML 6 document: loads synchronously, keeps the properties set with setProperty.</summary>
    Public Class DOMDocument60
        Inherits IXMLDOMDocument2

        Public Sub New()
            MyBase.New(New XmlDocument)
            Register(mobjNode, Me)
        End Sub

        Friend Sub New(ByVal objDoc As XmlDocument)
            MyBase.New(objDoc)
        End Sub

    End Class

    ' the MSXML 3 document class: the same behaviour
    Public Class DOMDocument
        Inherits DOMDocument60
    End Class

    ''' <summary>Synchronous HTTP requests through System.Net; open's user and password become the credentials.</summary>
    Public Class XMLHTTP60
        Implements IXMLHTTPRequest

        Private mobjRequest As HttpWebRequest
        Private mintStatus As Integer
        Private mstrStatusText As String = ""
        Private mstrResponseText As String = ""

        ''' <summary>
        ''' varAsync is accepted but ignored, so send always blocks until the whole response has
        ''' been read. In MSXML, leaving varAsync out means an asynchronous request, where send
        ''' returns at once and status and responseText are only filled in later.
        ''' </summary>
        Public Sub open(ByVal bstrMethod As String, ByVal bstrUrl As String, Optional ByVal varAsync As Object = Nothing, Optional ByVal bstrUser As Object = Nothing, Optional ByVal bstrPassword As Object = Nothing)
            mobjRequest = CType(WebRequest.Create(bstrUrl), HttpWebRequest)
            mobjRequest.Method = bstrMethod
            If TypeOf bstrUser Is String AndAlso CStr(bstrUser) <> "" Then
                mobjRequest.Credentials = New NetworkCredential(CStr(bstrUser), CStr(If(bstrPassword, "")))
            End If
            mintStatus = 0
            mstrStatusText = ""
            mstrResponseText = ""
        End Sub

        Public Sub setRequestHeader(ByVal bstrHeader As String, ByVal bstrValue As String) Implements IXMLHTTPRequest.setRequestHeader
            Select Case bstrHeader.ToLowerInvariant()
                Case "content-type"
                    mobjRequest.ContentType = bstrValue
                Case Else
                    mobjRequest.Headers(bstrHeader) = bstrValue
            End Select
        End Sub

        Private Sub IXMLHTTPRequest_open(ByVal bstrMethod As String, ByVal bstrUrl As String, <Runtime.InteropServices.Optional> ByVal varAsync As Object, <Runtime.InteropServices.Optional> ByVal bstrUser As Object, <Runtime.InteropServices.Optional> ByVal bstrPassword As Object) Implements IXMLHTTPRequest.open
            open(bstrMethod, bstrUrl, varAsync, bstrUser, bstrPassword)
        End Sub

        Private Sub IXMLHTTPRequest_send(<Runtime.InteropServices.Optional> ByVal varBody As Object) Implements IXMLHTTPRequest.send
            send(varBody)
        End Sub

        Public Sub send(Optional ByVal varBody As Object = Nothing)
            Dim objResponse As HttpWebResponse
            ' Only a String body is written, encoded as UTF-8. A byte array or a DOM document
            ' passed as the body is dropped without error and the request goes out empty, whereas
            ' MSXML sends those bodies as bytes and as the document's XML.
            If TypeOf varBody Is String Then
                Dim arrBody() As Byte = Encoding.UTF8.GetBytes(CStr(varBody))
                mobjRequest.ContentLength = arrBody.Length
                Using objStream As Stream = mobjRequest.GetRequestStream()
                    objStream.Write(arrBody, 0, arrBody.Length)
                End Using
            End If
            Try
                objResponse = CType(mobjRequest.GetResponse(), HttpWebResponse)
            Catch ex As WebException When ex.Response IsNot Nothing
                objResponse = CType(ex.Response, HttpWebResponse)
            End Try
            Using objResponse
                mintStatus = CInt(objResponse.StatusCode)
                mstrStatusText = objResponse.StatusDescription
                ' The response is always decoded as UTF-8, whatever charset the Content-Type
                ' header names. MSXML's responseText follows a byte order mark or the declared
                ' charset, so a response in another encoding can come out with different
                ' characters here.
                Using objReader As New StreamReader(objResponse.GetResponseStream(), Encoding.UTF8)
                    mstrResponseText = objReader.ReadToEnd()
                End Using
            End Using
        End Sub

        Public Sub abort() Implements IXMLHTTPRequest.abort
            If mobjRequest IsNot Nothing Then mobjRequest.Abort()
        End Sub

        Public ReadOnly Property status() As Integer Implements IXMLHTTPRequest.status
            Get
                Return mintStatus
            End Get
        End Property

        Public ReadOnly Property statusText() As String Implements IXMLHTTPRequest.statusText
            Get
                Return mstrStatusText
            End Get
        End Property

        Public ReadOnly Property responseText() As String Implements IXMLHTTPRequest.responseText
            Get
                Return mstrResponseText
            End Get
        End Property

        ' the interface's vtable gaps (getResponseHeader, getAllResponseHeaders; responseXML): no call reaches them
        Private Sub _VtblGap1_2() Implements IXMLHTTPRequest._VtblGap1_2
        End Sub

        Private Sub _VtblGap2_1() Implements IXMLHTTPRequest._VtblGap2_1
        End Sub
    End Class

End Namespace
