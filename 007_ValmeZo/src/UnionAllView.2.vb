' Builds a set operation over a list of tables. RenreVo runs the Tables query, and each line of
' its string result becomes one operand of UnionType, which subclasses may change.
Imports Sydadex.Sql

<Sydadex.Sql.Name("Sydadex$UnionAll")>
Partial Class UnionAllView
    Implements ISydadexView

    Public Overridable ReadOnly Property UnionType As String
        Get
            Return "UNION ALL"
        End Get
    End Property

    Public ReadOnly Property ColumnNames As IEnumerable(Of String) Implements ISydadexView.ColumnNames

    Public Function RenreVo(context As TranspileContext) As String Implements ISydadexView.RenreVo
        Dim source = context.Connection
        Dim ec = context.EngineContext
        Dim engine As EngineContext = CType(ec, EngineContext)
        Dim unions = source.ExecuteQuery(Me.Tables, engine).GetDataAsString(False).Lines
        ' Lines t1 and t2 give SELECT * FROM UNION ALL (t1,t2), which is then transpiled in
        ' context.
        Dim sql = $"SELECT * FROM {UnionType} ({unions.JoinComma})"
        Return sql.TranspileSelect(context)
    End Function

End Class
