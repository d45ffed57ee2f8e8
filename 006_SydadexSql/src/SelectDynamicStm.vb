''' <summary>
''' Emits a query whose result is itself SQL code. For RenreVo it prints SELECT DYNAMIC followed by
''' the query. Otherwise it runs the query at generation time and transpiles the returned text,
''' yielding each resulting statement.
''' </summary>
Friend Class SelectDynamicStm
    Inherits DMLStm
    Implements IQueryStatement
    Public Sub New(query As IQueryStatement)
        MyBase.New(InstructionType.SelectDynamic)
        Me.Query = query
    End Sub

    Public Property Query As IQueryStatement Implements IQueryStatement.Query


    Friend Overrides Iterator Function Codes(config As Config) As IEnumerable(Of SqlString)


        If config.IsRenreVo Then
            Dim sb As New Text.StringBuilder
            sb.AppendLine("SELECT DYNAMIC")
            sb.AppendLine(Query.Code(config))
            Yield sb.ToString
        Else
            ' Without a connection the query cannot run, so no code can be produced.
            If config.Connection Is Nothing Then Throw New SydadexException("Es necesario definir la conexión para ejecutar el código dinámico.")
            Dim context = config.TranspileContext
            Dim code = CurrentDomain.ExecuteQuery(Query, context).GetDataAsString(True)
            For Each line In code.Transpile(config)
                Yield line
            Next
        End If

    End Function

End Class
