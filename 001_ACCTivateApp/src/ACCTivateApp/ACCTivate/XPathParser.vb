Option Strict On

Imports System
Imports System.IO
Imports System.ServiceModel.Dispatcher
Imports System.Text
Imports System.Xml
Imports System.Xml.XPath

Namespace ACCTivateApp.ACCTivate
	'''<summary>This class holds a reference to an XML Document, 
	''' providing a read-only Xpath-oriented set of members
	''' to query it.</summary>
	Public MustInherit Class XPathParserBase
		Implements ACCTivateApp.ACCTivateAppInterfaces.IXPathParser

		''' <summary>An IXmlNamespaceResolver to lookup for XPath prefixes,
		''' built either from a manager or externally (this is an 
		''' XmlNamespaceManager or an XPath message context).</summary>
		Public m_Namespaces As IXmlNamespaceResolver
		''' <summary>A navigator to the XML content.</summary>
		Public Nav As XPathNavigator

		''' <summary>Extracts a value from XML given its XPath.</summary>
		''' <param name="XPath">A text path describing where to find the
		''' requested XML value. See <c>GetXPathValue</c>
		''' for more information.</param>
		''' <returns>The value from the XML, or the empty string "".</returns>
		Public Function GetValue(XPath As String) As String
			' Nav sits on the document root, so the XPath is evaluated from the root.
			Return Common.GetXPathValue(Nav, XPath, m_Namespaces)
		End Function
		''' <summary>Extracts a value from XML given its XPath, where the 
		''' XPath is relative to a given <c>XPathNavigator</c>
		''' position.</summary>
		''' <param name="Navigator">Navigator position to start the XPath from.
		''' If omitted or <c>Nothing</c>, the root element will be used.</param>
		''' <param name="XPath">A text path describing where to find the
		''' requested XML value. See <c>GetXPathValue</c>
		''' for more information.</param>
		''' <returns>The value from the XML, or the empty string "".</returns>
		Public Function GetXPathValue(Navigator As XPathNavigator, XPath As String) As String
			Return Common.GetXPathValue(Navigator, XPath, m_Namespaces)
		End Function
		''' <summary>Returns whether the given XPath has any matching element in the XPathDocument.</summary>
		''' <param name="XPath">A text path describing what element(s) 
		''' to check for.</param>
		''' <returns>Whether an element exists in the XPathDocument
		''' corresponding to the XPath.</returns>
		Public Function Exists(XPath As String) As Boolean
			Return Common.XPathElementExists(Nav, XPath, m_Namespaces)
		End Function
		''' <summary>Returns whether the given XPath has any matching element in the XPathDocument.</summary>
		''' <param name="Navigator">A positioned navigator to execute the XPath from. 
		''' May be null, in which case the Doc's readonly navigator is used
		''' and the XPath must be absolute.</param>
		''' <param name="XPath">A text path describing what element(s) 
		''' to check for.</param>
		''' <returns>Whether an element exists in the XPathDocument
		''' corresponding to the XPath.</returns>
		Public Function XPathElementExists(Navigator As XPathNavigator, XPath As String) As Boolean
			Return Common.XPathElementExists(Navigator, XPath, m_Namespaces)
		End Function
		''' <summary>Returns how many nodes in the XPathNodeIterator.</summary>
		''' <param name="XPath">An XPath to select a collection of elements.</param>
		''' <returns>Count of elements that match the xpath.</returns>
		Public Function Count(XPath As String) As Integer
			Return Common.XPathElementCount(Nav, XPath, m_Namespaces)
		End Function
		''' <summary>Creates a new XML reader for a given untrusted XML string.</summary>
		''' <param name="XmlValue">XML string to convert into an XmlReader.</param>
		''' <param name="AcceptDTD">Should XML DOCTYPE declarations be accepted?
		''' Default is False. If omitted, potential XML hacking exploits will not
		''' be possible.</param>
		''' <returns>An XmlReader configured as passed.</returns>
		Public Shared Function NewXmlReader(XmlValue As String,
		 Optional AcceptDTD As Boolean = False) As XmlReader
			Dim Settings As New XmlReaderSettings()
			' Without AcceptDTD the reader accepts fragments, such as several top-level elements,
			' and any DOCTYPE raises an XmlException. With AcceptDTD a single root is required and
			' the DTD is skipped, not processed.
			Settings.ConformanceLevel = If(AcceptDTD, System.Xml.ConformanceLevel.Document,
			 System.Xml.ConformanceLevel.Fragment)
			Settings.DtdProcessing = If(AcceptDTD, Xml.DtdProcessing.Ignore,
			 Xml.DtdProcessing.Prohibit)
			Return XmlReader.Create(New StringReader(XmlValue), Settings)
		End Function
		''' <summary>Formats a given XML string for display.</summary>
		''' <param name="XmlValue">XML string to convert into an XmlReader.</param>
		''' <param name="AcceptDTD">Should XML DOCTYPE declarations be accepted?
		''' Default is False. If omitted, potential XML hacking exploits will not
		''' be possible.</param>
		''' <returns>Prettyprinted XML with indentation on new lines
		''' without attributes on separate lines.</returns>
		Public Shared Function PrettyPrint(XmlValue As String,
		 Optional AcceptDTD As Boolean = False) As String
			Return PrettyPrint(NewXmlReader(XmlValue, AcceptDTD))
		End Function
		''' <summary>Formats a given XML string for display.</summary>
		''' <param name="XmlReader">XML reader to print from.</param>
		''' <returns>Prettyprinted XML with indentation on new lines
		''' without attributes on separate lines.</returns>
		Public Shared Function PrettyPrint(XmlReader As XmlReader) As String
			Dim XmlWriterSettings As New XmlWriterSettings()
			Dim Sb As New StringBuilder()
			XmlWriterSettings.OmitXmlDeclaration = True
			XmlWriterSettings.Indent = True
			XmlWriterSettings.NewLineOnAttributes = False
			' The writer follows the reader's conformance level, so fragments with several
			' top-level elements can be written.
			XmlWriterSettings.ConformanceLevel = If(XmlReader.Settings Is Nothing,
			 ConformanceLevel.Document, XmlReader.Settings.ConformanceLevel)
			Using XmlOut As XmlWriter = XmlWriter.Create(Sb, XmlWriterSettings)
				' When the reader is in its initial state, WriteNode reads to the end, so the
				' reader cannot be reused afterwards. Default attributes are not written.
				XmlOut.WriteNode(XmlReader, False)
			End Using
			Return Sb.ToString()
		End Function
		''' <summary>Formats a given XML navigator for display.</summary>
		''' <param name="Nav">XML navigator to print from its current node,
		''' forwards until end of current element.</param>
		''' <returns>Prettyprinted XML with indentation on new lines
		''' without attributes on separate lines.</returns>
		Public Shared Function PrettyPrint(Nav As XPathNavigator) As String
			Dim XmlWriterSettings As New XmlWriterSettings()
			Dim Sb As New StringBuilder()
			XmlWriterSettings.OmitXmlDeclaration = True
			XmlWriterSettings.Indent = True
			XmlWriterSettings.NewLineOnAttributes = False
			' Fragment level lets a navigator on a non-root node, or on a document with several
			' top-level nodes, be written without a conformance error.
			XmlWriterSettings.ConformanceLevel = ConformanceLevel.Fragment
			Using XmlOut As XmlWriter = XmlWriter.Create(Sb, XmlWriterSettings)
				XmlOut.WriteNode(Nav, False)
			End Using
			Return Sb.ToString()
		End Function
		''' <summary>Formats a given XML string for display.</summary>
		''' <returns>Prettyprinted XML with indentation on new lines
		''' without attributes on separate lines.</returns>
		Public Function PrettyPrint() As String
			Return PrettyPrint(Nav)
		End Function

		''' <summary>Selects nodes from the XPathDocument.</summary>
		''' <param name="XPath">A string representation of an XPath expression,
		''' or a translatable fragment.</param>
		''' <returns>An XPathNodeIterator object.</returns>
		Public Function [Select](XPath As String) As XPathNodeIterator
			' Prefixes in the XPath must be registered in m_Namespaces, or the select raises an
			' XPathException.
			Return Nav.Select(XPath, m_Namespaces)
		End Function
		''' <summary>Selects nodes from the XPathDocument, relative to a given
		''' <c>XPathNavigator</c> position.</summary>
		''' <param name="Navigator">Navigator position to start the XPath from.
		''' If omitted or <c>Nothing</c>, the root element will be used.</param>
		''' <param name="XPath">A string representation of an XPath expression,
		''' or a translatable fragment.</param>
		''' <returns>An XPathNodeIterator object.</returns>
		Public Function [Select](Navigator As XPathNavigator,
		 XPath As String) As XPathNodeIterator
			' Nothing falls back to Nav, so the path is then evaluated from the document root.
			Return If(Navigator Is Nothing, Nav, Navigator).Select(XPath, m_Namespaces)
		End Function
		''' <summary>Returns the (unparsed) inner XML data inside an element or attribute
		''' that matches the given XPath, in the XPathDocument.</summary>
		''' <param name="XPath">A text path describing the selection to run
		''' on the XPathDocument. Must be an element or attribute (though the 
		''' matched attribute may be an xmlns attribute, if the XPathParser
		''' was built with a namespace-aware <c>IXmlNamespaceResolver</c>).</param>
		''' <returns>Value of the inner contents for the matching element, 
		''' or of the matching attribute's value, or the empty string "".</returns>
		Public Overridable Function GetInnerXml(XPath As String) As String
			Dim Iter As XPathNodeIterator
			Iter = [Select](XPath)
			' Only the first match is used, and later matches are ignored.
			If Iter.MoveNext Then
				Return Iter.Current.InnerXml()
			Else
				Return ""
			End If
		End Function
		''' <summary>Returns the (unparsed) inner XML data inside an element or 
		''' attribute
		''' that matches the given XPath, in the XPathDocument.</summary>
		''' <param name="Navigator">Navigator position to start the XPath from.
		''' If omitted or <c>Nothing</c>, the root element will be used.</param>
		''' <param name="XPath">A text path describing the selection to run
		''' on the XPathDocument. Must be an element or attribute (though the 
		''' matched attribute may be an xmlns attribute, if the XPathParser
		''' was built with a namespace-aware <c>IXmlNamespaceResolver</c>).</param>
		''' <returns>Value of the inner contents for the matching element, 
		''' or of the matching attribute's value, or the empty string "".</returns>
		Public Overridable Function GetInnerXml(Navigator As XPathNavigator,
		 XPath As String) As String
			Dim Iter As XPathNodeIterator
			Iter = [Select](Navigator, XPath)
			If Iter.MoveNext Then
				Return Iter.Current.InnerXml()
			Else
				Return ""
			End If
		End Function
	End Class
	''' <summary>A read-only class that implements XPath on an input XML file
	''' through an underlying XPathDocument.</summary>
	Public Class XPathParser
		Inherits XPathParserBase
		''' <summary>An XPathDocument that holds a readonly, XPath-accessible
		''' copy of the parsed Xml.</summary>
		Public Doc As XPathDocument

		Public Sub New(Xml As String)
			Me.New(NewXmlReader(Xml))
		End Sub
		Public Sub New(XmlReader As XmlReader)
			' XPathDocument reads the whole reader here and cannot be edited afterwards.
			Me.New(New XPathDocument(XmlReader))
		End Sub
		Public Sub New(XPathDocument As XPathDocument)
			Doc = XPathDocument
			Nav = Doc.CreateNavigator()
			' The manager shares the navigator's name table. Prefixes must be added with
			' AddNamespace before a prefixed XPath is used.
			m_Namespaces = New XmlNamespaceManager(Nav.NameTable)
		End Sub

		''' <summary>Allows you to assign an <c>XmlNamespaceManager</c>
		''' when parsing XPaths in GetXPathValue (contrast with <c>Namespaces</c>).</summary>
		Public Property Namespaces As XmlNamespaceManager
			Get
				' Throws InvalidCastException if m_Namespaces was assigned a resolver that is not
				' an XmlNamespaceManager.
				Return DirectCast(m_Namespaces, XmlNamespaceManager)
			End Get
			Set(Value As XmlNamespaceManager)
				' Assigning Nothing leaves only XPaths without prefixes usable.
				m_Namespaces = Value
			End Set
		End Property
	End Class
	''' <summary>A read-only class that implements XPath on an input XML file
	''' through an underlying XPathDocument.</summary>
	Public Class XPathXsltParser
		Inherits XPathParserBase
		''' <summary>An XPathDocument that holds a readonly, XPath-accessible
		''' copy of the original Xml.</summary>
		Public Doc As XPathDocument

		Public Sub New(Xml As String)
			Me.New(NewXmlReader(Xml))
		End Sub
		Public Sub New(XmlReader As XmlReader)
			Doc = New XPathDocument(XmlReader)
			Nav = Doc.CreateNavigator()
			' XPathMessageContext is an XsltContext, so XPaths may use the functions and
			' predeclared prefixes it provides.
			m_Namespaces = New XPathMessageContext()
		End Sub

		''' <summary>Formats a given XML string for display.</summary>
		''' <returns>Prettyprinted XML with indentation on new lines
		''' without attributes on separate lines.</returns>
		Public Shadows Function PrettyPrint() As String
			' Shadows applies only when the call goes through an XPathXsltParser reference. The
			' output is the same as the base method.
			Return XPathParserBase.PrettyPrint(Nav)
		End Function

		''' <summary>Allows you to assign an <c>XPathMessageContext</c>
		''' when parsing XPaths in GetXPathValue (contrast with <c>Namespaces</c>).</summary>
		Public ReadOnly Property Namespaces As XPathMessageContext
			Get
				Return DirectCast(m_Namespaces, XPathMessageContext)
			End Get
		End Property
	End Class
	''' <summary>A mutable class that implements XPath on an input XML file
	''' through a <c>System.Xml.XmlDocument</c>.</summary>
	Public Class XPathParserXmlDocument
		Inherits XPathParserBase
		''' <summary>An XmlDocument holding readonly, XPath-accessible data
		''' that imports the original Xml data.</summary>
		Public Doc As XmlDocument

		Public Sub New(Xml As String)
			Me.New(NewXmlReader(Xml))
		End Sub
		Public Sub New(XmlReader As XmlReader)
			Doc = New XmlDocument()
			' Load reads the whole reader into an editable document. PreserveWhitespace stays
			' False, so insignificant whitespace is dropped.
			Doc.Load(XmlReader)
			' The XmlDocument navigator is editable, which SetValue and the InnerXml setters rely
			' on.
			Nav = Doc.CreateNavigator()
			m_Namespaces = New XmlNamespaceManager(Nav.NameTable)
		End Sub
		Public Sub New(Doc As XmlDocument)
			' The caller's document is wrapped without copying, so edits through this parser
			' change that document.
			Me.Doc = Doc
			Nav = Doc.CreateNavigator()
			m_Namespaces = New XmlNamespaceManager(Nav.NameTable)
		End Sub

		''' <summary>Sets the value of the first element for a given XPath.
		''' This is used to edit values in the XmlDocument, within bounds.</summary>
		''' <param name="XPath">A text path describing which value to modify.</param>
		''' <param name="Value">Value to assign.</param>
		''' <remarks>Setting values within an XmlDocument is much more efficient.
		''' than doing this in an XPathDocument, where the whole document 
		''' must be rewritten after every change.</remarks>
		''' <returns>True if any node was edited, else False.</returns>
		Public Function SetValue(XPath As String, Value As String) As Boolean
			Return SetValue(Nothing, XPath, Value)
		End Function
		''' <summary>Sets the value of the first element for a given XPath.
		''' This is used to edit values in the XmlDocument, within bounds.</summary>
		''' <param name="Navigator">A positioned navigator to execute the XPath from. 
		''' May be null, in which case the Doc's navigator is used
		''' and the XPath must be absolute.</param>
		''' <param name="XPath">A text path describing which value to modify.
		''' This is relative to the given Navigator.</param>
		''' <param name="Value">Value to assign.</param>
		''' <remarks>Setting values within an XmlDocument is much more efficient.
		''' than doing this in an XPathDocument, where the whole document 
		''' must be rewritten after every change.</remarks>
		''' <returns>True if any node was edited, else False.</returns>
		Public Function SetValue(Navigator As XPathNavigator, XPath As String, Value As String) As Boolean
			Dim Iter As XPathNodeIterator
			Iter = [Select](Navigator, XPath)
			If Iter.MoveNext Then
				' Only the first match is changed. On an element, SetValue replaces all of its
				' children with a single text node.
				Iter.Current.SetValue(Value)
				Return True
			Else
				Return False
			End If
		End Function

		''' <summary>Returns the XML document to its normal text form.</summary>
		''' <returns>The original XML, but with the assigned values.</returns>
		Public Overrides Function ToString() As String
			' Reflects every edit made through Nav, SetValue or SetInnerXml, because they all act
			' on Doc.
			Return Doc.OuterXml()
		End Function

		''' <summary>Sets the (unparsed) inner XML data inside an element 
		''' in the base XmlDocument.
		''' Note that XPathParserXmlDocument.Nav is the same object as the
		''' XPathParserXmlDocument.Doc navigator, so changes to inner
		''' XML will be seen by readers of XPathParserXmlDocument.Nav
		''' no matter how you apply them.
		''' </summary>
		''' <param name="XPath">A text path describing the selection to run
		''' on the XmlDocument. Must be an element or attribute (though the 
		''' matched attribute must be an xmlns attribute, if the XPathParser
		''' was built with a namespace-aware <c>IXmlNamespaceResolver</c>).</param>
		''' <param name="Value">New inner XML data.</param>
		''' <remarks>You can set inner XML given a parent navigator,
		''' or just run the plain XPath.</remarks>
		Public Overridable Sub SetInnerXml(Navigator As XPathNavigator,
		 XPath As String, Value As String)
			Dim Iter As XPathNodeIterator
			Iter = [Select](Navigator, XPath)
			If Iter.MoveNext Then
				' Value is parsed as XML, and malformed markup raises an XmlException. When
				' nothing matches, the document is left unchanged and no error is raised.
				Iter.Current.InnerXml = Value
			End If
		End Sub
		''' <summary>Sets the (unparsed) inner XML data inside an element 
		''' in the base XmlDocument.</summary>
		''' <param name="XPath">A text path describing the selection to run
		''' on the XmlDocument. Must be an element or attribute (though the 
		''' matched attribute must be an xmlns attribute, if the XPathParser
		''' was built with a namespace-aware <c>IXmlNamespaceResolver</c>).</param>
		''' <param name="Value">New inner XML data.</param>
		''' <remarks>You can set inner XML given a parent navigator,
		''' or just run the plain XPath.</remarks>
		Public Overridable Sub SetInnerXml(XPath As String, Value As String)
			Dim Iter As XPathNodeIterator
			Iter = [Select](XPath)
			If Iter.MoveNext Then
				' Same behaviour as the overload above, with the path evaluated from the document
				' root.
				Iter.Current.InnerXml = Value
			End If
		End Sub

		''' <summary>Allows you to assign an <c>XmlNamespaceManager</c>
		''' when parsing XPaths in GetXPathValue (contrast with <c>Namespaces</c>).</summary>
		Public ReadOnly Property Namespaces As XmlNamespaceManager
			Get
				Return DirectCast(m_Namespaces, XmlNamespaceManager)
			End Get
		End Property
	End Class
End Namespace
