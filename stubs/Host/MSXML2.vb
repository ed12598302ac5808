' Stand-in for MSXML 3.0's DOMDocument30 and the IXMLDOM node types (msxml3.dll), over System.Xml.
Imports System.Collections
Imports System.IO
Imports System.Xml

Namespace MSXML2

    Public Class DOMDocument30

        Private doc As New XmlDocument

        ''' <summary>
        ''' Both settings are stored but never read. load always parses the whole file before it
        ''' returns and never validates. In MSXML, async True lets load return before parsing ends,
        ''' and validateOnParse checks the document against its DTD or schema.
        ''' </summary>
        Public Property async As Boolean = True
        Public Property validateOnParse As Boolean = True

        ' Like MSXML: a missing or malformed file leaves an empty document and returns False.
        Public Function load(ByVal xmlSource As Object) As Boolean
            doc = New XmlDocument
            Try
                ' xmlSource is taken only as a file path, whereas MSXML's load also accepts a URL
                ' or a stream.
                Using fs As New FileStream(CStr(xmlSource), FileMode.Open, FileAccess.Read)
                    doc.Load(fs)
                End Using
                Return True
            Catch ex As Exception When TypeOf ex Is IOException OrElse TypeOf ex Is XmlException OrElse TypeOf ex Is UnauthorizedAccessException
                doc = New XmlDocument
                Return False
            End Try
        End Function

        Public ReadOnly Property documentElement As IXMLDOMElement
            Get
                Return CType(IXMLDOMNode.Wrap(doc.DocumentElement), IXMLDOMElement)
            End Get
        End Property

        Public ReadOnly Property xml As String
            Get
                Return doc.OuterXml
            End Get
        End Property

        Public Function createElement(ByVal tagName As String) As IXMLDOMElement
            Return New IXMLDOMElement(doc.CreateElement(tagName))
        End Function

        Public Function createTextNode(ByVal data As String) As IXMLDOMText
            Return New IXMLDOMText(doc.CreateTextNode(data))
        End Function

        Public Sub Save(ByVal destination As Object)
            ' destination is taken only as a file path, whereas MSXML's save also accepts other
            ' objects, such as another DOM document.
            Using fs As New FileStream(CStr(destination), FileMode.Create, FileAccess.Write)
                doc.Save(fs)
            End Using
        End Sub

    End Class

    Public Class IXMLDOMNode

        Friend ReadOnly node As XmlNode

        Friend Sub New(ByVal node As XmlNode)
            Me.node = node
        End Sub

        Friend Shared Function Wrap(ByVal node As XmlNode) As IXMLDOMNode
            If node Is Nothing Then Return Nothing
            If TypeOf node Is XmlElement Then Return New IXMLDOMElement(node)
            If TypeOf node Is XmlText Then Return New IXMLDOMText(node)
            Return New IXMLDOMNode(node)
        End Function

        Public ReadOnly Property childNodes As IXMLDOMNodeList
            Get
                Return New IXMLDOMNodeList(node.ChildNodes)
            End Get
        End Property

        Public Function hasChildNodes() As Boolean
            Return node.HasChildNodes
        End Function

        Public ReadOnly Property firstChild As IXMLDOMNode
            Get
                Return Wrap(node.FirstChild)
            End Get
        End Property

        Public ReadOnly Property lastChild As IXMLDOMNode
            Get
                Return Wrap(node.LastChild)
            End Get
        End Property

        Public Function appendChild(ByVal newChild As IXMLDOMNode) As IXMLDOMNode
            node.AppendChild(newChild.node)
            Return newChild
        End Function

        Public Function insertBefore(ByVal newChild As IXMLDOMNode, ByVal refChild As IXMLDOMNode) As IXMLDOMNode
            node.InsertBefore(newChild.node, If(refChild Is Nothing, Nothing, refChild.node))
            Return newChild
        End Function

        Public Function removeChild(ByVal childNode As IXMLDOMNode) As IXMLDOMNode
            node.RemoveChild(childNode.node)
            Return childNode
        End Function

        Public Property text As String
            Get
                Return node.InnerText
            End Get
            Set(ByVal value As String)
                node.InnerText = value
            End Set
        End Property

    End Class

    Public Class IXMLDOMElement
        Inherits IXMLDOMNode

        Friend Sub New(ByVal node As XmlNode)
            MyBase.New(node)
        End Sub

        Public ReadOnly Property tagName As String
            Get
                Return node.Name
            End Get
        End Property

        ' Like MSXML: a missing attribute gives Null.
        Public Function getAttribute(ByVal name As String) As Object
            Dim attr As XmlAttribute = node.Attributes(name)
            If attr Is Nothing Then Return DBNull.Value
            Return attr.Value
        End Function

        Public Sub setAttribute(ByVal name As String, ByVal value As Object)
            CType(node, XmlElement).SetAttribute(name, CStr(value))
        End Sub

    End Class

    Public Class IXMLDOMText
        Inherits IXMLDOMNode

        Friend Sub New(ByVal node As XmlNode)
            MyBase.New(node)
        End Sub

    End Class

    ' A snapshot of the children, so that removing a node while walking the list leaves the walk intact.
    Public Class IXMLDOMNodeList
        Implements IEnumerable

        Private ReadOnly items As New ArrayList

        Friend Sub New(ByVal nodes As XmlNodeList)
            For Each n As XmlNode In nodes
                items.Add(IXMLDOMNode.Wrap(n))
            Next
        End Sub

        Public ReadOnly Property length As Integer
            Get
                Return items.Count
            End Get
        End Property

        Default Public ReadOnly Property item(ByVal index As Integer) As IXMLDOMNode
            Get
                If index < 0 OrElse index >= items.Count Then Return Nothing
                Return CType(items(index), IXMLDOMNode)
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return items.GetEnumerator()
        End Function

    End Class

End Namespace
