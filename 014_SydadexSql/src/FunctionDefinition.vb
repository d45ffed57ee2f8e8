''' <summary>
''' Holds a function definition that either returns a query result as TABLE or returns a declared
''' type from a statement body, and renders its header and body for the target config. Name helpers
''' split the dotted FunctionName.FullName from the right: the last part is the name, the one before
''' it the schema, and the third from the end the database. SQL output drops the database part,
''' wraps a query in RETURN ( ... ), and wraps a body that is not a BlockStatement in BEGIN/END.
''' </summary>
Friend Class FunctionDefinition
    Inherits ScriptNode

    Friend ReadOnly FunctionName As FunctionName
    Private ReadOnly FunctionBody As ScriptNode
    Private ReadOnly Parameters As ParameterIdentifierList
    Private ReadOnly ReturnType As DataType
    Private ReadOnly Query As UnionStatement

    ''' <summary>
    ''' This constructor leaves ReturnType and FunctionBody unset; Code tests Query first, so
    ''' ReturnType is read only when Query is Nothing.
    ''' </summary>
    Sub New(nombre As FunctionName, parameters As ParameterIdentifierList, query As UnionStatement)
        Me.FunctionName = nombre
        Me.Query = query
        Me.Parameters = parameters
    End Sub

    Sub New(nombre As FunctionName, parameters As ParameterIdentifierList, returnType As DataType, block As ScriptNode)
        Me.FunctionName = nombre
        Me.FunctionBody = block
        Me.ReturnType = returnType
        Me.Parameters = parameters
    End Sub


    Friend Overrides Function Code(config As Config) As SqlString
        Dim sb As New System.Text.StringBuilder
        Dim nombre = If(config.IsSql, Me.NombreConEsquema, Me.NombreCompleto)

        Dim returns = If(Query Is Nothing, Me.ReturnType.Code(config).SQL, "TABLE")
        sb.AppendLine($"{nombre}({Parameters.Code(config)}) RETURNS {returns} AS")
        If Not config.IsSql Then
            If Query IsNot Nothing Then
                sb.AppendLine(Query.Code(config).Tabulado)
            Else
                sb.AppendLine(Me.FunctionBody.Code(config))
            End If
        Else
            If Query IsNot Nothing Then
                sb.AppendLine("RETURN (")
                ' Leading semicolons are trimmed so that the query text sits directly inside the
                ' RETURN parentheses.
                sb.AppendLine(Query.Code(config).SQL.TrimStart(";").Tabulado)
                sb.AppendLine(")")
            ElseIf TypeOf Me.FunctionBody Is BlockStatement Then
                sb.AppendLine(Me.FunctionBody.Code(config).SQL.TrimStart(";"))
            Else
                sb.AppendLine($"BEGIN")
                sb.AppendLine(Me.FunctionBody.Code(config).Tabulado)
                sb.AppendLine($"END")
            End If
        End If
        Return sb.ToString
    End Function

    Function Nombre() As String
        Return NombreCompleto.Split(".").Last()
    End Function


    Function NombreCompleto() As String
        Return Me.FunctionName.FullName
    End Function
    Function TieneDatabase() As Boolean
        Return NombreCompleto.Split(".").Count > 2
    End Function

    Function DatabaseName() As String
        ' Example: for db.dbo.fn the reversed parts are fn, dbo, db, so ElementAt(2) gives db,
        ' Esquema gives dbo and NombreConEsquema gives dbo.fn; for dbo.fn, TieneDatabase is false
        ' and the name is used unchanged.
        If Me.TieneDatabase Then Return Me.NombreCompleto.Split(".").Reverse.ElementAt(2)
        Return String.Empty
    End Function

    Function NombreConEsquema() As String
        If Me.TieneDatabase Then Return $"{Me.Esquema}.{Me.Nombre}"
        Return NombreCompleto()
    End Function

    Function Esquema() As String
        ' A one-part name has no schema, so an empty string is returned instead of indexing past
        ' the end.
        If NombreCompleto.Split(".").Count = 1 Then Return String.Empty
        Return NombreCompleto.Split(".").Reverse.ElementAt(1)
    End Function
End Class
