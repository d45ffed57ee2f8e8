''' <summary>
''' The data types as one set across dialects: each dialect's spelling of a type is read into one
''' shared name (the SQL Server one), which is written back in the spelling of any dialect.
''' </summary>
Partial Public Class TypeName

    ''' <summary>
    ''' Shared name, .NET type, kind of arguments (0 none, 1 length, 2 precision and scale) and the
    ''' other spellings that mean it.
    ''' </summary>
    Private Class TypeInfo
        Public Name As String
        Public NetType As Type
        Public Arguments As Integer
        Public Aliases As String()
        Public Postgres As String
    End Class

    Private Shared ReadOnly Tipos As TypeInfo() = {
        New TypeInfo With {.Name = "bit", .NetType = GetType(Boolean), .Aliases = {"boolean", "bool"}, .Postgres = "boolean"},
        New TypeInfo With {.Name = "tinyint", .NetType = GetType(Byte), .Aliases = {}, .Postgres = "smallint"},
        New TypeInfo With {.Name = "smallint", .NetType = GetType(Short), .Aliases = {"int2"}, .Postgres = "smallint"},
        New TypeInfo With {.Name = "int", .NetType = GetType(Integer), .Aliases = {"integer", "int4"}, .Postgres = "integer"},
        New TypeInfo With {.Name = "bigint", .NetType = GetType(Long), .Aliases = {"int8", "int64"}, .Postgres = "bigint"},
        New TypeInfo With {.Name = "decimal", .NetType = GetType(Decimal), .Arguments = 2, .Aliases = {"numeric", "number"}, .Postgres = "numeric"},
        New TypeInfo With {.Name = "money", .NetType = GetType(Decimal), .Aliases = {"smallmoney"}, .Postgres = "money"},
        New TypeInfo With {.Name = "float", .NetType = GetType(Double), .Aliases = {"double", "double precision", "float8", "float64"}, .Postgres = "double precision"},
        New TypeInfo With {.Name = "real", .NetType = GetType(Single), .Aliases = {"float4"}, .Postgres = "real"},
        New TypeInfo With {.Name = "date", .NetType = GetType(Date), .Aliases = {}, .Postgres = "date"},
        New TypeInfo With {.Name = "datetime", .NetType = GetType(Date), .Aliases = {"datetime2", "smalldatetime", "timestamp", "timestamp without time zone"}, .Postgres = "timestamp"},
        New TypeInfo With {.Name = "datetimeoffset", .NetType = GetType(DateTimeOffset), .Aliases = {"timestamptz", "timestamp with time zone"}, .Postgres = "timestamptz"},
        New TypeInfo With {.Name = "time", .NetType = GetType(TimeSpan), .Aliases = {}, .Postgres = "time"},
        New TypeInfo With {.Name = "char", .NetType = GetType(String), .Arguments = 1, .Aliases = {"character"}, .Postgres = "char"},
        New TypeInfo With {.Name = "nchar", .NetType = GetType(String), .Arguments = 1, .Aliases = {}, .Postgres = "char"},
        New TypeInfo With {.Name = "varchar", .NetType = GetType(String), .Arguments = 1, .Aliases = {"character varying", "string"}, .Postgres = "varchar"},
        New TypeInfo With {.Name = "nvarchar", .NetType = GetType(String), .Arguments = 1, .Aliases = {}, .Postgres = "varchar"},
        New TypeInfo With {.Name = "text", .NetType = GetType(String), .Aliases = {"ntext"}, .Postgres = "text"},
        New TypeInfo With {.Name = "binary", .NetType = GetType(Byte()), .Arguments = 1, .Aliases = {}, .Postgres = "bytea"},
        New TypeInfo With {.Name = "varbinary", .NetType = GetType(Byte()), .Arguments = 1, .Aliases = {"image", "bytea", "blob"}, .Postgres = "bytea"},
        New TypeInfo With {.Name = "uniqueidentifier", .NetType = GetType(Guid), .Aliases = {"uuid"}, .Postgres = "uuid"}
    }

    Private ReadOnly Property Info As TypeInfo
        Get
            ' A name the parser keeps as written (datetime2, timestamp...) is the type it is an alias of.
            Return Tipos.FirstOrDefault(Function(t) t.Name.Equals(Name, StringComparison.OrdinalIgnoreCase) OrElse t.Aliases.Contains(If(Name, "").ToLowerInvariant))
        End Get
    End Property

    ''' <summary>
    ''' The shared type a dialect's type name stands for; an unknown name is kept as written.
    ''' </summary>
    Public Shared Function Create(dialect As SqlDialect, typeName As String) As TypeName
        Dim nombre = typeName.Trim.ToLowerInvariant
        Dim tipo = Tipos.FirstOrDefault(Function(t) t.Name = nombre OrElse t.Aliases.Contains(nombre))
        Return Created(tipo, nombre)
    End Function

    ''' <summary>
    ''' The .NET type of the values of the type (Object when it is not known).
    ''' </summary>
    Public ReadOnly Property NetType As Type
        Get
            Return If(Info?.NetType, GetType(Object))
        End Get
    End Property

    Public Function IsSameTypeName(other As TypeName) As Boolean
        Return other IsNot Nothing AndAlso String.Equals(Name, other.Name, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' The type name with the arguments it takes: (length), (max) for -1, (precision,scale).
    ''' </summary>
    Public Function AddArguments(arg1 As Integer, arg2 As Integer?) As String
        Return AddArguments(Name, arg1, arg2)
    End Function

    Private Function AddArguments(nombre As String, arg1 As Integer, arg2 As Integer?) As String
        Select Case If(Info?.Arguments, 0)
            Case 1
                If arg1 = -1 Then Return $"{nombre}(max)"
                If arg1 > 0 Then Return $"{nombre}({arg1})"
            Case 2
                If arg1 > 0 AndAlso arg2.HasValue Then Return $"{nombre}({arg1},{arg2.Value})"
                If arg1 > 0 Then Return $"{nombre}({arg1})"
        End Select
        Return nombre
    End Function

    Public Function SydadexFullName(arg1 As Integer, arg2 As Integer?) As String
        Return AddArguments(arg1, arg2)
    End Function

    ''' <summary>
    ''' The type as the dialect writes it, with its arguments.
    ''' </summary>
    Public Function DialectFullName(dialect As SqlDialect, arg1 As Integer, arg2 As Integer?) As String
        ' DuckDB takes PostgreSQL's type names (and no max length either).
        If (dialect = SqlDialect.Postgres OrElse dialect = SqlDialect.DuckDB) AndAlso Info IsNot Nothing Then
            ' Postgres has no max length: an unbounded text type is text.
            If Info.Arguments = 1 AndAlso arg1 = -1 AndAlso Info.NetType Is GetType(String) Then Return "text"
            If Info.NetType Is GetType(Byte()) Then Return Info.Postgres
            Return AddArguments(Info.Postgres, arg1, arg2)
        End If
        Return AddArguments(arg1, arg2)
    End Function

End Class
