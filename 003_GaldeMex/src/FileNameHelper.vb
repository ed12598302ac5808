' Shortens a backslash-separated path for display by keeping the root up to the first backslash
' and the last segment, with "..." between them. A path that already fits within maxLength, or has
' no backslash at all, is returned unchanged.
Imports System.Windows.Forms


Public Class FileNameHelper

    Private Shared myInstance As FileNameHelper
    Private Sub New()
    End Sub

    Public Shared Function getShortURL(ByVal mruValue As String, ByVal maxLength As Integer) As String
        Dim rightLength, leftLength As Integer
        Dim rightPath, refineUrl As String
        Dim firstIndex As Integer

        If mruValue.Length <= maxLength Then
            Return mruValue
        Else
            ' This is the length of the text up to and including the first backslash, e.g. 3 for
            ' "C:\a\b\file.txt".
            firstIndex = Strings.Left(mruValue, mruValue.IndexOf("\") + 1).Length
            ' in case of a server path keep one more character
            If mruValue.IndexOf("\\") <> -1 Then
                ' For "\\srv\share\f.txt" the first backslash is at index 0, so this widens the
                ' kept prefix from "\" to "\\".
                firstIndex = firstIndex + 1
            End If
            rightLength = Strings.Right(mruValue, mruValue.Length - mruValue.LastIndexOf("\")).Length
            leftLength = mruValue.Length - rightLength
            If leftLength > 0 Then
                rightPath = mruValue.Substring(mruValue.Length - rightLength)
                ' The last segment still carries its leading backslash. It is cut to maxLength-11
                ' characters plus "..." only when maxLength exceeds 11. So "C:\a\b\file.txt" with
                ' maxLength 10 becomes "C:\...\file.txt", which is not held to maxLength.
                If maxLength > 11 And rightPath.Length > (maxLength - 11) Then
                    rightPath = rightPath.Substring(0, maxLength - 11) & "..."
                End If
                Dim leftPath As String = mruValue.Substring(0, firstIndex)
                If mruValue.IndexOf("\") <> mruValue.LastIndexOf("\") Then
                    refineUrl = leftPath & "..." & rightPath
                Else
                    ' With a single backslash the prefix already ends in it, so the segment's own
                    ' leading backslash is dropped.
                    refineUrl = leftPath & rightPath.Substring(1, rightPath.Length - 1)
                End If
                Return refineUrl
            Else
                Return mruValue
            End If
        End If

    End Function


End Class
