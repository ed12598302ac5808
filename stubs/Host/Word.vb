' Stand-in for Microsoft Word's automation objects (Word.Application): it opens an HTML page and saves its content under another name.
Imports System.Collections
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace Word

    Public Enum WdViewType
        wdPrintView = 3
    End Enum

    Public Enum WdSaveOptions
        wdSaveChanges = -1
    End Enum

    Public Enum WdOriginalFormat
        wdWordDocument = 0
    End Enum

    <ProgId("Word.Application")>
    Public Class Application

        Public ReadOnly Property Documents As New Documents
        Public ReadOnly Property ActiveWindow As New Window
        Public Property Visible As Boolean
        ''' <summary>
        ''' Fixed in this stub, whereas Word reports the version that is installed.
        ''' </summary>
        Public ReadOnly Property Version As String = "11.0"

        ''' <summary>
        ''' Does nothing here, whereas Word quits and, when asked, saves the open documents.
        ''' </summary>
        Public Sub Quit(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal OriginalFormat As Object = Nothing, Optional ByVal RouteDocument As Object = Nothing)
        End Sub

    End Class

    Public Class Documents

        Public Function Open(ByVal FileName As Object, Optional ByVal ConfirmConversions As Object = Nothing) As Document
            Return New Document(File.ReadAllBytes(CStr(FileName)))
        End Function

    End Class

    Public Class Window
        Public ReadOnly Property View As New View
    End Class

    Public Class View
        Public Property Type As WdViewType
        Public Property TableGridlines As Boolean
    End Class

    Public Class Document

        Private ReadOnly content As Byte()

        Public ReadOnly Property InlineShapes As New ArrayList
        Public ReadOnly Property PageSetup As New PageSetup

        ' Each <img> of the page is a linked picture; Word names its source by the file name alone.
        Friend Sub New(ByVal content As Byte())
            Me.content = content
            Dim html As String = System.Text.Encoding.Default.GetString(content)
            For Each m As Match In Regex.Matches(html, "<img\b[^>]*?\bsrc\s*=\s*[""']?([^""'\s>]+)", RegexOptions.IgnoreCase)
                Dim src As String = m.Groups(1).Value
                Dim shape As New InlineShape
                shape.LinkFormat.SourceName = src.Substring(src.LastIndexOfAny(New Char() {"/"c, "\"c}) + 1)
                InlineShapes.Add(shape)
            Next
        End Sub

        ''' <summary>
        ''' Writes the opened file's bytes unchanged and ignores FileFormat and every change to the
        ''' page setup, view and pictures. Word would save in the format asked for, with those
        ''' changes.
        ''' </summary>
        Public Sub SaveAs(ByVal FileName As Object, Optional ByVal FileFormat As Object = Nothing)
            File.WriteAllBytes(CStr(FileName), content)
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal OriginalFormat As Object = Nothing, Optional ByVal RouteDocument As Object = Nothing)
        End Sub

    End Class

    Public Class PageSetup
        Public Property LeftMargin As Single
        Public Property RightMargin As Single
        Public Property TopMargin As Single
        Public Property BottomMargin As Single
    End Class

    Public Class InlineShape
        Public ReadOnly Property LinkFormat As New LinkFormat
        Public Property LockAspectRatio As Integer
        Public Property Height As Single
        Public Property Width As Single
    End Class

    Public Class LinkFormat
        Public Property SourceName As String
        Public Property SavePictureWithDocument As Boolean
    End Class

    Public Class [Global]
    End Class

End Namespace
