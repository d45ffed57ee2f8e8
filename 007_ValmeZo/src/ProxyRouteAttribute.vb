' Splits a slash-separated route template into segments, where "*" is a wildcard. IsMatch compares
' the segment count and the literal segments, and GetParams returns the path segments that sit
' under wildcards. Precedence counts the literal segments before the first wildcard.
Imports Sydadex.Sql
Public Class ProxyRouteAttribute : Inherits Attribute
    Private _Parts As IEnumerable(Of String)
    Public ReadOnly Property Path As String
        Get
            Return Parts.Join("/")
        End Get
    End Property
    Public Property Parts As IEnumerable(Of String)
        Get
            Return _Parts
        End Get
        Set(value As IEnumerable(Of String))
            _Parts = value
        End Set
    End Property
    Public Sub New(path As String)
        Parts = GetParts(path)
    End Sub
    Private Function GetParts(path As String) As IEnumerable(Of String)
        ' Slashes are trimmed at both ends first, so "/a/b/" and "a/b" both give {"a","b"}, and a
        ' blank path gives no parts.
        path = path.TrimStart("/"c).TrimEnd("/"c).Trim
        If path.IsEmpty Then Return {}
        Return path.Split("/").ToList
    End Function
    Public Function IsMatch(path As String) As Boolean
        Dim pathParts = GetParts(path)
        If pathParts.Count <> Me.Parts.Count Then Return False
        For Each i In Me.Parts.Count.Range
            Dim part = Me.Parts.ElementAt(i)
            If part <> "*" AndAlso part <> pathParts.ElementAt(i) Then Return False
        Next
        Return True
    End Function
    Public Function GetParams(path As String) As IEnumerable(Of String)
        Dim pathParts = GetParts(path)
        Return Me.Parts.Count.Range.Where(Function(i) Me.Parts.ElementAt(i) = "*").Select(Function(i) pathParts.ElementAt(i)).NullIfEmpty()
    End Function
    Public ReadOnly Property Precedence As Int32
        Get
            Return Me.Parts.TakeWhile(Function(p) p <> "*").Count
        End Get
    End Property
End Class
