' Stand-in for mshtml, Internet Explorer's HTML document model: the tags and attributes of a local page, read by regular expressions; no script ever runs.
Imports System.IO
Imports System.Net
Imports System.Text.RegularExpressions

Namespace mshtml

    Public Interface IHTMLDocument2
        ReadOnly Property all() As HTMLElementCollection
        ReadOnly Property url() As String
    End Interface

    Public Interface IHTMLElement
        Property innerHTML() As String
    End Interface

    Public Class HTMLDocument
        Implements IHTMLDocument2

        Private Shared ReadOnly Hidden As New Regex("<!--.*?-->|<script\b.*?</script\s*>|<style\b.*?</style\s*>", RegexOptions.Singleline Or RegexOptions.IgnoreCase)
        Private Shared ReadOnly StartTag As New Regex("<([a-z][\w:-]*)([^>]*)>", RegexOptions.IgnoreCase)

        Friend ReadOnly Browser As AxSHDocVw.AxWebBrowser
        Friend ReadOnly Location As String
        Private ReadOnly m_base As Uri
        Private ReadOnly m_url As String
        Private ReadOnly m_window As HTMLWindow2
        Private ReadOnly m_elements As New List(Of HTMLElement)

        ' Loads the file that location names (a file URI or a path); about:blank and a missing file give an empty page.
        Friend Sub New(ByVal browser As AxSHDocVw.AxWebBrowser, ByVal location As String)
            Me.Browser = browser
            Me.Location = location
            m_window = New HTMLWindow2(Me)
            m_url = location
            Dim address As Uri = Nothing
            If Not Uri.TryCreate(location, UriKind.Absolute, address) OrElse Not address.IsFile Then Exit Sub
            m_base = address
            ' As Internet Explorer gives it for a local page: file:// and the path with backslashes.
            m_url = "file://" & address.LocalPath.Replace("/"c, "\"c)
            Dim source As String
            Try
                source = Hidden.Replace(File.ReadAllText(MatchCase(address.LocalPath)), "")
            Catch missing As IOException
                ' No such file, or a link to a page not yet written (which Mono's File.Exists counts as a file).
                Exit Sub
            End Try
            For Each found As Match In StartTag.Matches(source)
                m_elements.Add(New HTMLElement(source, found))
            Next
        End Sub

        Public ReadOnly Property url() As String Implements IHTMLDocument2.url
            Get
                Return m_url
            End Get
        End Property

        Public ReadOnly Property all() As HTMLElementCollection Implements IHTMLDocument2.all
            Get
                Return New HTMLElementCollection(m_elements)
            End Get
        End Property

        Public ReadOnly Property parentWindow() As HTMLWindow2
            Get
                Return m_window
            End Get
        End Property

        Public Function getElementsByTagName(ByVal tagName As String) As HTMLElementCollection
            Return New HTMLElementCollection(m_elements.FindAll(Function(element) String.Equals(element.tagName, tagName, StringComparison.OrdinalIgnoreCase)))
        End Function

        ' As Windows finds a file: a folder or name whose exact spelling is missing takes the entry that matches it ignoring case.
        Private Shared Function MatchCase(ByVal fullName As String) As String
            If File.Exists(fullName) OrElse Directory.Exists(fullName) Then Return fullName
            Dim folder As String = Path.GetDirectoryName(fullName)
            If String.IsNullOrEmpty(folder) Then Return fullName
            folder = MatchCase(folder)
            Dim name As String = Path.GetFileName(fullName)
            If Directory.Exists(folder) Then
                For Each entry As String In Directory.GetFileSystemEntries(folder)
                    If String.Equals(Path.GetFileName(entry), name, StringComparison.OrdinalIgnoreCase) Then Return entry
                Next
            End If
            Return Path.Combine(folder, name)
        End Function

        ' A relative URL is taken from this page's folder; backslashes count as slashes.
        Friend Function Resolve(ByVal url As String) As String
            url = url.Replace("\"c, "/"c)
            If m_base Is Nothing Then Return url
            Return New Uri(m_base, url).AbsoluteUri
        End Function

    End Class

    Public Class HTMLElementCollection
        Private ReadOnly m_elements As List(Of HTMLElement)

        Friend Sub New(ByVal elements As List(Of HTMLElement))
            m_elements = elements
        End Sub

        ' The index-th element whose id or name is name (the first when index is left out).
        Public Function item(ByVal name As Object, Optional ByVal index As Object = Nothing) As Object
            Dim skip As Integer = If(index Is Nothing, 0, CInt(index))
            For Each element As HTMLElement In m_elements
                If String.Equals(element.Attribute("id"), CStr(name), StringComparison.OrdinalIgnoreCase) OrElse String.Equals(element.Attribute("name"), CStr(name), StringComparison.OrdinalIgnoreCase) Then
                    If skip = 0 Then Return element
                    skip -= 1
                End If
            Next
            Return Nothing
        End Function
    End Class

    Public Class HTMLElement
        Implements IHTMLElement

        Private Shared ReadOnly Attributes As New Regex("([^\s=/""']+)(?:\s*=\s*(?:""([^""]*)""|'([^']*)'|([^\s>]+)))?")

        Friend ReadOnly tagName As String
        Private ReadOnly m_attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Private ReadOnly m_source As String
        Private ReadOnly m_contentStart As Integer
        Private m_innerHTML As String
        Private m_value As String

        Friend Sub New(ByVal source As String, ByVal startTag As Match)
            tagName = startTag.Groups(1).Value.ToUpperInvariant()
            For Each found As Match In Attributes.Matches(startTag.Groups(2).Value)
                If Not m_attributes.ContainsKey(found.Groups(1).Value) Then
                    m_attributes.Add(found.Groups(1).Value, WebUtility.HtmlDecode(found.Groups(2).Value & found.Groups(3).Value & found.Groups(4).Value))
                End If
            Next
            m_source = source
            m_contentStart = startTag.Index + startTag.Length
            m_value = Attribute("value")
        End Sub

        Friend Function Attribute(ByVal name As String) As String
            Dim found As String = Nothing
            m_attributes.TryGetValue(name, found)
            Return If(found, "")
        End Function

        Public Property Value() As String
            Get
                Return m_value
            End Get
            Set(ByVal value As String)
                m_value = value
            End Set
        End Property

        ' Setting it does not change the page's elements.
        Public Property innerHTML() As String Implements IHTMLElement.innerHTML
            Get
                If m_innerHTML Is Nothing Then m_innerHTML = ContentSource()
                Return m_innerHTML
            End Get
            Set(ByVal value As String)
                m_innerHTML = value
            End Set
        End Property

        ' The page's script handler would run here; no script runs.
        Public Sub onclick()
        End Sub

        ' The source up to the matching end tag, counting nested tags of the same name.
        Private Function ContentSource() As String
            Dim depth As Integer = 1
            For Each found As Match In New Regex("<(/?)" & Regex.Escape(tagName) & "\b[^>]*>", RegexOptions.IgnoreCase).Matches(m_source, m_contentStart)
                depth += If(found.Groups(1).Value = "", 1, -1)
                If depth = 0 Then Return m_source.Substring(m_contentStart, found.Index - m_contentStart)
            Next
            Return ""
        End Function
    End Class

    Public Class HTMLWindow2
        Private ReadOnly m_document As HTMLDocument

        Friend Sub New(ByVal document As HTMLDocument)
            m_document = document
        End Sub

        ' Raises NewWindow2 on the page's browser and loads the page into the browser handed back.
        Public Function open(ByVal url As String, ByVal name As String, ByVal features As String, ByVal replace As Boolean) As Object
            Return m_document.Browser.OpenWindow(m_document.Resolve(url))
        End Function

        ' Raises WindowClosing on the page's browser.
        Public Sub close()
            m_document.Browser.CloseWindow()
        End Sub
    End Class

End Namespace
