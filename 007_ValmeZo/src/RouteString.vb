' Models a route template where square brackets mark optional tails and each segment may hold one
' {name} placeholder, and matches paths against it. RouteOptions expands the brackets into plain
' alternative routes, Segments parses a bracket-free route into RouteSegment objects, and
' MatchDictionary tries the alternatives and returns captured placeholder values. RouteOptions,
' Segments and ParamCount are computed on first use and cached.
Imports Sydadex.Sql

''' <summary>
''' Trabaja una ruta, por ejemplo una Api, o la ruta de una url,
''' que puede contener un elemento variable que se representa como {name}
''' En principio solo está previsto que sea el último elemento (no esté permitido más
''' de una variable, y tampoco después de esta otro elemento).
''' </summary>
''' <remarks>
''' Creo que no se está usando realmente. No tiene referencias.
''' </remarks>
<StringWidening>
<Obsolete("Creo que no se está usando realmente. No tiene referencias.")>
Public Class RouteString
    Private ReadOnly Route As String
    Sub New(route As String)
        Me.Route = route
    End Sub

    Public Shared Widening Operator CType(p1 As RouteString) As String
        If p1 Is Nothing Then Return Nothing
        Return p1.Route
    End Operator

    Public Shared Widening Operator CType(p1 As String) As RouteString
        Return New RouteString(p1)
    End Operator

    Private _RouteOptions As List(Of RouteString)

    Function RouteOptions() As IEnumerable(Of RouteString)
        If Me._RouteOptions Is Nothing Then
            Dim LRes As New List(Of RouteString)
            Dim dept As Integer
            Dim sb As New Text.StringBuilder
            ' The builder keeps its text, so each "[" stores everything read so far:
            ' "api/items[/{id}]" gives "api/items" then "api/items/{id}", and "a[b[c]]" gives "a",
            ' "ab", "abc". Unbalanced brackets throw.
            For Each c In Me.Route
                Select Case CStr(c)
                    Case "["
                        LRes.Add(sb.ToString)
                        dept += 1
                    Case "]"
                        If dept = 0 Then Throw New RouteException(Me)
                        dept -= 1
                    Case Else
                        sb.Append(c)
                End Select
            Next
            If dept <> 0 Then Throw New RouteException(Me)
            LRes.Add(sb.ToString)
            Me._RouteOptions = LRes
        End If
        Return Me._RouteOptions
    End Function


    Function GetSegmentsIgnoringOptions() As IEnumerable(Of String)

        ' Brackets stay in the text; only "/" and "\" split it, and empty pieces from doubled or
        ' edge separators are dropped.
        Return Me.ToString.Split({"/", "\"}.ToArray, StringSplitOptions.RemoveEmptyEntries)
    End Function

    Private _Segments As List(Of RouteSegment)
    ReadOnly Property Segments As List(Of RouteSegment)
        Get
            If Me._Segments Is Nothing Then
                Dim l As New List(Of RouteSegment)
                Dim current As New Text.StringBuilder
                Dim flg As Boolean
                ' Only bracket-free routes parse. A separator with nothing before it, such as a
                ' leading or doubled one, or inside braces, throws, and braces may not nest or be
                ' empty. A trailing separator is allowed because the final empty piece is skipped.
                For Each c In Me.Route
                    If CStr(c) = "[" Or CStr(c) = "]" Then Throw New RouteException(Me)
                    If CStr(c) = "/" Or CStr(c) = "\" Then
                        If current.ToString = String.Empty Then Throw New RouteException(Me)
                        If flg Then Throw New RouteException(Me)
                        l.Add(New RouteSegment(current.ToString))
                        current = New Text.StringBuilder
                    Else
                        If CStr(c) = "{" Then
                            If flg Then Throw New RouteException(Me)
                            flg = True
                        ElseIf CStr(c) = "}" Then
                            If Not flg Then Throw New RouteException(Me)
                            If CStr(current.ToString.Last) = "{" Then Throw New RouteException(Me)
                            flg = False
                        End If
                        current.Append(c)
                    End If
                Next

                If flg Then Throw New RouteException(Me)
                Dim s = current.ToString
                If s <> String.Empty Then l.Add(New RouteSegment(s))
                Me._Segments = l
                If Me.ContainsAll Then
                    If Me._Segments.Last IsNot Me.SegmentAll Then Throw New RouteException(Me)
                End If
            End If
            Return Me._Segments
        End Get
    End Property

    Private _ParamCount As Integer = -1
    ReadOnly Property ParamCount As Integer
        Get
            If Me._ParamCount = -1 Then
                ' The last option holds the whole route with every optional part included.
                Me._ParamCount = Me.RouteOptions.Last.Segments.Where(Function(seg) seg.Param IsNot Nothing).Count
            End If
            Return Me._ParamCount
        End Get
    End Property


    Private Function SegmentAll() As RouteSegment
        Return Me.Segments.Where(Function(s) s.IsAll).FirstOrDefault
    End Function

    Private Function ContainsAll() As Boolean
        Return Me.SegmentAll IsNot Nothing
    End Function

    Public Overrides Function ToString() As String
        Return Me.Route
    End Function


    Function MatchDictionary(path As PathString) As StringDictionary(Of String)
        ' Options are tried shortest first and the first match wins.
        If Me.RouteOptions.Count > 1 Then
            For Each opt In Me.RouteOptions
                Dim dic = opt.MatchDictionary(path)
                If dic IsNot Nothing Then Return dic
            Next
            Return Nothing
        ElseIf path.Segments.Count <> Me.Segments.Count() AndAlso Not Me.ContainsAll Then
            Return Nothing
        Else
            Dim Dic As New StringDictionary(Of String)
            Dim Index As Integer
            For Each segment In Me.Segments
                If Index = path.Segments.Count Then Return Nothing
                Dim SegmentPath = path.Segments(Index)
                If Not segment.Match(SegmentPath) Then Return Nothing
                ' A repeated placeholder name keeps the later value; a match without placeholders
                ' returns an empty dictionary, so only Nothing means no match.
                If segment.Param IsNot Nothing Then
                    Dic.AddOrUpdate(segment.Param, segment.GetParamValue(SegmentPath))
                End If
                Index += 1
            Next
            Return Dic
        End If
    End Function


    Function Match(path As PathString) As Boolean
        Return Me.MatchDictionary(path) IsNot Nothing
    End Function

    ''' <summary>
    ''' Chooses the first option whose interpolation variable names include every given name and
    ''' match their count, e.g. {"id"} selects "api/items/{id}" over "api/items"; Nothing if none
    ''' fits.
    ''' </summary>
    Function SelectRouteForParams(params As IEnumerable(Of String)) As RouteString
        Return Me.RouteOptions.
            Select(
                Function(opt)
                    Return New With {opt, .Vars = opt.ToString.StringInterpolationVariablesNames}
                End Function).
            Where(Function(a) a.Vars.ContainsAll(params) AndAlso a.Vars.Count = params.Count).
            Select(Function(a) a.opt).
            FirstOrDefault
    End Function

End Class
