' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.ToolStripMenuItemArray (the VB6 compatibility library): a menu control array.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Class ToolStripMenuItemArray
        Inherits Component
        Implements ISupportInitialize

        Private ReadOnly items As New Dictionary(Of Short, ToolStripMenuItem)

        Public Sub New()
        End Sub

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal o As ToolStripMenuItem, ByVal Index As Short)
            items(Index) = o
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As ToolStripMenuItem
            Get
                Return items(Index)
            End Get
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        ''' <summary>
        ''' Empty here. The library's EndInit hooks the array's events to its items, but this stub
        ''' declares no events.
        ''' </summary>
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

    End Class

End Namespace
