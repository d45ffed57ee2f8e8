' Parses one route piece into literal text or a single {name} placeholder with fixed text around
' it, then tests path pieces against it. The constructor splits and checks the braces once, and
' Match and GetParamValue reuse Prefix, Sufix and Param; a piece of just "*" matches anything.
Imports Sydadex.Sql

Public Class RouteSegment
    Friend ReadOnly Segment As String
    Friend ReadOnly Prefix As String
    Friend ReadOnly Sufix As String
    Friend ReadOnly Param As String

    Sub New(segment As String)
        Me.Segment = segment
        Dim InicioBrak = segment.FindString("{")
        Dim FinBrak = segment.FindString("}")
        ' FindString is read as a 1-based position with 0 for absent, so "id{x}.json" gives 3 and
        ' 5, hence Prefix "id", Param "x", Sufix ".json". A lone brace, or "}" before "{", throws.
        If InicioBrak <> 0 Or FinBrak <> 0 Then
            If InicioBrak = 0 Or FinBrak = 0 Then Throw New RouteException(Me)
            If InicioBrak > FinBrak Then Throw New RouteException(Me)
            Me.Prefix = Me.Segment.Left(InicioBrak - 1)
            Me.Sufix = Me.Segment.Substring(FinBrak)
            Me.Param = segment.Substring(InicioBrak, FinBrak - InicioBrak - 1)
            If Me.Sufix.Contains("{") Then Throw New RouteException(Me)
            If Me.Sufix.Contains("}") Then Throw New RouteException(Me)
        End If
    End Sub


    Public Shared Widening Operator CType(p1 As RouteSegment) As String
        Return p1.Segment
    End Operator

    Public Shared Widening Operator CType(p1 As String) As RouteSegment
        Return New RouteSegment(p1)
    End Operator

    Public Overrides Function ToString() As String
        Return Me.Segment
    End Function

    Function IsAll() As Boolean
        Return Me.Segment = "*"
    End Function

    Function Match(segmentPath As String) As Boolean
        If Me.IsAll Then Return True
        If Me.Param Is Nothing Then
            Return Me.Segment = segmentPath
        Else
            Return Me.GetParamValue(segmentPath) IsNot Nothing
        End If
    End Function

    Function GetParamValue(segmentPath As String) As String
        If Me.Param IsNot Nothing Then
            If segmentPath.StartsWith(Me.Prefix) AndAlso
                segmentPath.EndsWith(Me.Sufix) Then
                ' The placeholder must take at least one character: "id42.json" gives length 2 and
                ' returns "42", but "id.json" gives 0 and returns Nothing, so Match fails.
                Dim l = segmentPath.Length - Me.Prefix.Length - Me.Sufix.Length
                If l > 0 Then Return segmentPath.Substring(Me.Prefix.Length, l)
            End If
        End If
        Return Nothing
    End Function

End Class
