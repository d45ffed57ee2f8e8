' Splits a route template such as "/users/{id:int}" into segments and marks braced ones as
' parameters. Match accepts a path with the same segment count whose fixed segments are
' equivalent. GetVariables then turns each parameter segment of that path into a SQL variable,
' typed Integer for ":int" and String otherwise. DefaultVariables gives the same variables with
' empty or zero values.
Imports Sydadex.Sql

Public Class EndpointRoute
    Private Property Segments As List(Of String) 'Lista de segmentos. Ej: "/users/{user_name:string}/{year:int}" => {"users", "{user_name:string}", "{year:int}"}
    ''' <summary>
    ''' Indexes of non-parameter segments; only these are compared in Match.
    ''' </summary>
    Private FixedIndexes As List(Of Integer)
    Public ReadOnly Property PathWithoutTypedParameters As String
        Get
            Dim sln = "/"
            ' Fixed segments are kept and each parameter becomes {key}; for example,
            ' "/users/{user_name:string}/{year:int}" gives "/users/{user_name}/{year}".
            Dim path = (From index In Segments.Count.Range
                        Let isParameter = FixedIndexes.Contains(index)
                        Let part = If(isParameter, Segments(index), $"{{{Parameters.Single(Function(param) param.Index = index).Key}}}")
                        Select part).Join("/")
            Return sln & path
        End Get
    End Property
    Friend ReadOnly Property Parameters As List(Of Parameter)
#Region "Constructor"
    Public Sub New(path As String)
        Segments = GetSegments(path)
        _Parameters = (From index In Segments.Count.Range
                       Let segment = Segments(index)
                       Where IsParameterSegment(segment)
                       Select New Parameter(index, segment)).ToList
        Dim parameterIndexes = Parameters.Select(Function(param) param.Index)
        ' Complement of the parameter indexes, so every segment index is either fixed or a
        ' parameter.
        Me.FixedIndexes = (Segments.Count.Range.Except(parameterIndexes)).ToList
    End Sub
#End Region
#Region "Public methods"
    Public Function Match(requestedPath As String) As Boolean
        Dim requestedSegments = GetSegments(requestedPath)
        ' Segment counts must agree; parameter segments then accept any text, even non-numeric
        ' text for an :int parameter.
        If requestedSegments.Count <> Segments.Count Then Return False
        For Each fixedIndex In FixedIndexes
            If Not Segments(fixedIndex).EsEquivalente(requestedSegments(fixedIndex)) Then Return False
        Next
        Return True
    End Function
#End Region
#Region "Private methods"
    Private Function GetSegments(path As String) As List(Of String)
        ' Template and requested paths go through the same normalizing, trimming and splitting on
        ' "/", so their segment indexes line up.
        Return path.ToWebSlashes.TrimSlashes.Split("/").ToList
    End Function
    Private Function IsParameterSegment(segment As String) As Boolean
        Return segment.StartsWith("{") AndAlso segment.EndsWith("}")
    End Function
#End Region

    Friend ReadOnly Property DefaultVariables As IEnumerable(Of ISqlVariable)
        Get
            Return Parameters.Select(Function(param) param.GetDefaultVariable)
        End Get
    End Property
    Class Parameter
        Public Sub New(index As Integer, segment As String)
            Me.Index = index
            ' Key is the text before the first colon inside the braces: "{year:int}" gives "year",
            ' and "{id}" gives "id".
            Me.Key = segment.Slice(1, -1).Split(":").First
            ' Only a ":int}" ending gives Integer; ":string", any other type, or no type gives
            ' String.
            If segment.Slice(-5).EsEquivalente(":int}".NoTranslate) Then
                DataType = GetType(Integer)
            Else
                DataType = GetType(String)
            End If
        End Sub
        Public Property Index As Integer
        Public Property Key As String
        Public Property DataType As Type
        Public Function GetSqlVariable(segment As String) As ISqlVariable
            Dim value As Object
            If DataType.IsNumericType Then
                value = segment.ToInt
            Else
                value = segment
            End If
            Return New SqlVariable(Key, SydadexConvert.CreateExpression(value))
        End Function

        ''' <summary>
        ''' String parameters default to an empty string, and others to their type's default (0 for
        ''' Integer).
        ''' </summary>
        Public Function GetDefaultVariable() As ISqlVariable
            Dim defaultValue As Object
            If DataType Is GetType(String) Then
                defaultValue = String.Empty
            Else
                defaultValue = DataType.DefaultValue
            End If
            Dim expression As IExpression = SydadexConvert.CreateExpression(defaultValue)

            Return New SqlVariable(Key, expression)
        End Function



    End Class
    ''' <summary>
    ''' Devuelve las distintas variables a partir de una ruta
    ''' </summary>
    ''' <param name="requestedPath">El path del cual se intentan obtener las variables</param>
    Friend Iterator Function GetVariables(requestedPath As String) As IEnumerable(Of ISqlVariable)
        Dim requestedSegments = GetSegments(requestedPath)
        Dim pars = New ExpressionDictionary
        For Each param In Parameters
            Dim requestedSegment = requestedSegments(param.Index)
            Yield param.GetSqlVariable(requestedSegment)
        Next
    End Function


End Class
