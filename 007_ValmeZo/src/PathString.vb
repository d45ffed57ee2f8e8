' Wraps a path string with trailing whitespace removed and converts implicitly to and from String.
' It offers helpers for the extension and MIME type, and for forward-slash, URL-style path
' arithmetic. Segments splits the path once and caches the result. UrlToRoot, PathTo,
' AllSegmentsButLast and LastSegments all build on it, which is sound because Path is set only in
' the constructor.
Imports Sydadex.Sql

<StringWidening>
Public Class PathString
    Private Path As String
    Sub New(path As String)
        Me.Path = path?.TrimEnd
    End Sub

    Public Shared Widening Operator CType(p1 As PathString) As String
        Return p1.Path
    End Operator

    Public Shared Widening Operator CType(path As String) As PathString
        Return New PathString(path)
    End Operator

    <NoSerialize> Public ReadOnly Property Extension As FileExtensions
        Get
            Return TempDirectory.Combine(Path).FileExtension
        End Get
    End Property

    <NoSerialize> Public ReadOnly Property PathExtension As String
        Get
            Return IO.Path.GetExtension(Path)
        End Get
    End Property

    <NoSerialize> Public ReadOnly Property MimeType As String
        Get
            Return Device.GetMimeType(PathExtension)
        End Get
    End Property

    Public Function GetMimeType() As Sql.MimeType
        ' JavaScript is matched before the scan. When no enum description equals the MIME type,
        ' the enum's default value is returned.
        If MimeType = "text/javascript" Then Return Sydadex.Sql.MimeType.JS
        For Each mime In GetEnumValues(Of Sql.MimeType)()
            If mime.DescriptionAttribute = MimeType Then Return mime
        Next
        Return Nothing
    End Function

    Public Function IsPlainText() As Boolean
        ' The extension is upper-cased first, so the check ignores case.
        Return {".CSS", ".JS", ".TXT", ".CSV", ".SCSS"}.Contains(PathExtension.ToUpperInvariant)
    End Function

    Public Overrides Function ToString() As String
        Return Path
    End Function

    Public Function Combine(path As PathString) As PathString
        Dim pre = Me.Path.ToString.TrimFinalSlash
        Dim post = path.ToString.TrimStartingSlash
        ' A "." or empty prefix is dropped, e.g. "a/" with "/b" gives "a/b", and "." with "b"
        ' gives "b".
        If pre <> "." And pre <> String.Empty Then
            post = $"{pre}/{post}"
        End If
        ' Inner "./" segments are collapsed, e.g. "a/./b" becomes "a/b".
        post = post.Replace("/./", "/")
        Return post
    End Function

    Public Function ToWebSlashes() As PathString
        Return ToString.ToWebSlashes
    End Function


    ''' <summary>
    ''' Returns the path to come back to the root of this URL
    ''' </summary>
    Public Function UrlToRoot() As PathString
        ' Climbs one level per segment except the last, e.g. "a/b/c.html" has 3 segments and gives
        ' "../..", and a single segment gives ".".
        Dim sc = Me.Segments.Count
        If sc > 1 Then
            Return String.Join("/", "..".Repeat(sc - 1))
        Else
            Return "."
        End If
    End Function

    Public Function PathTo(target As String) As String
        If target IsNot Nothing AndAlso target.IsRelativePath Then
            ' Relative targets are rebased onto the root, e.g. from "a/b.html", "img/x.png"
            ' becomes "../img/x.png". Absolute targets and Nothing pass through.
            Return UrlToRoot.Combine(target)
        Else
            Return target
        End If
    End Function


    ''' <summary>
    ''' Gets all the segments of this path divided by the "/" character. Consecutives "/" should not happen.
    ''' </summary>
    Public ReadOnly Property Segments As IEnumerable(Of String)
        Get
            ' Computed once and cached. An empty or Nothing path compares equal to String.Empty in
            ' Visual Basic, so it yields no segments.
            If _Segments Is Nothing Then
                _Segments = New List(Of String)
                If Path <> String.Empty Then
                    _Segments.AddRange(Path.ToWebSlashes.Split("/"))
                End If
            End If
            Return _Segments
        End Get

    End Property
    Private _Segments As List(Of String)


    Public ReadOnly Property IsNullOrEmpty As Boolean
        Get
            Return Path.IsNullOrEmpty
        End Get
    End Property


    Public Function AllSegmentsButLast() As PathString
        ' With no segments, Count - 1 is -1 and Take returns nothing, giving an empty path.
        Dim sg = Me.Segments.Take(Me.Segments.Count - 1)
        Return String.Join("/", sg)
    End Function


    Public Function LastSegments() As PathString
        Return Me.Segments.Last
    End Function

End Class
