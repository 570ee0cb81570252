' Builds a fixed list of ZipItem wrappers from an array of Xceed AbstractFile entries. Callers can
' count the items, fetch one by position or by relative path, test membership and enumerate the
' list. The list is filled once in the constructor and never changed afterwards. The
' EditorBrowsable attribute hides the class from editor completion lists.
Option Explicit On

Imports System
Imports Xceed.Zip
Imports Xceed.FileSystem

Namespace Zip
    <System.ComponentModel.EditorBrowsable(System.ComponentModel.EditorBrowsableState.Never)>
    Public NotInheritable Class ZipItemCollection
        Implements System.Collections.IEnumerable

        Private _files As New System.Collections.ArrayList

        Protected Friend Sub New(ByVal _zippedFiles() As Xceed.FileSystem.AbstractFile)
            ' A Nothing array produces an empty collection instead of an error.
            If _zippedFiles Is Nothing Then Exit Sub
            For i As Integer = 0 To _zippedFiles.Length - 1
                _files.Add(New ZipItem(_zippedFiles(i)))
            Next
        End Sub
        Public ReadOnly Property Count() As Integer
            Get
                Return _files.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal index As Integer) As ZipItem
            Get
                ' An index outside 0 to Count - 1 makes ArrayList throw
                ' ArgumentOutOfRangeException.
                Item = _files.Item(index)
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal fullName As String) As ZipItem
            Get
                ' This is a linear, case-insensitive search on each item's FullName, and the first
                ' match wins. If nothing matches, the property returns Nothing.
                For i As Integer = 0 To _files.Count - 1
                    If CType(_files.Item(i), ZipItem).FullName.ToLower = fullName.ToLower Then
                        Return _files.Item(i)
                    End If
                Next
            End Get
        End Property

        Public Function Contains(ByVal item As Object) As Boolean
            ' ArrayList.Contains compares with Equals, which ZipItem does not override. So only
            ' the same instance matches, and a separately built ZipItem for the same file returns
            ' False.
            Return _files.Contains(item)
        End Function

        Public Function GetEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return _files.GetEnumerator()
        End Function
    End Class

End Namespace
