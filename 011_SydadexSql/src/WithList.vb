''' <summary>
''' Builds the WITH section of a statement: WithList writes WITH followed by its WithItems joined by
''' comma and line break, or an empty string when it has none, and CodeSoloQueries gives that list
''' without the keyword. A WithItem is either a variable assignment list, written as is, or a named
''' query written as name AS ( indented union ) with an optional materialize prefix. Giving it a
''' Materialize also gives it an alias named after the table, and SentenciaSQL then selects
''' everything from MaterializedName instead of the query's own SQL. Column lookups ignore case and
''' yield nothing without a query. WithInGroup writes WITHIN GROUP (ORDER BY items).
''' </summary>
Friend Class WithList : Inherits ScriptNodeList(Of WithItem)

    'códigico predefinido
    Public Sub New()
    End Sub
    Public Sub New(ByVal item As WithItem)
        MyBase.New(item)
    End Sub


    Friend Overrides Function Code(config As Config) As SqlString
        If Items.Count = 0 Then Return String.Empty
        Dim sb As New Text.StringBuilder
        sb.AppendLine("WITH")
        sb.AppendLine(CodeSoloQueries(config))
        Return sb.ToString
    End Function

    Public Function CodeSoloQueries(config As Config) As String
        Return String.Join("," & vbCrLf, Items.Select(Function(i) i.Code(config)))
    End Function
End Class
Friend Class WithItem : Inherits ScriptNode : Implements IConsultaMaterializada

    Public ReadOnly Property MaterializeInto As Materialize
    Public ReadOnly Property MaterializationName As TableName Implements IConsultaMaterializada.MaterializationName
        Get
            Return MaterializeInto?.TableName
        End Get
    End Property

    Friend UnionStatement As UnionStatement
    Friend TableName As TableName
    Friend ReadOnly AssignmentList As VariableAssignmentList
    Public Property AliasName As TableAliasName Implements IConsultaMaterializada.AliasName


    Public Sub New(assigments As VariableAssignmentList)
        Me.AssignmentList = assigments
    End Sub
    Public ReadOnly Property EsAssigment As Boolean
        Get
            Return Me.AssignmentList IsNot Nothing
        End Get
    End Property
    'codigo predefinido
    Public Sub New(tableName As String, ByVal unionStm As UnionStatement)
        Me.New(Nothing, New TableName(tableName), unionStm)
    End Sub
    Public Sub New(materialize As Materialize, ByVal id As TableName, ByVal unionStm As UnionStatement)
        Me.TableName = id
        Me.UnionStatement = unionStm
        Me.MaterializeInto = materialize
        If MaterializeInto IsNot Nothing Then
            AliasName = New TableAliasName(TableName.FullName) With {.MaterializeInto = New Materialize}
        End If
    End Sub


    Friend Overrides Function Code(config As Config) As SqlString
        Dim c As New Text.StringBuilder
        If AssignmentList IsNot Nothing Then
            c.AppendLine(AssignmentList.Code(config))
        Else
            If MaterializeInto IsNot Nothing Then
                c.AppendLine($"{MaterializeInto.Code(config)} {TableName.Code(config)} AS (")
            Else
                c.AppendLine($"{TableName.Code(config)} AS (")
            End If
            c.AppendLine((UnionStatement.Code(config)).Tabulado)
            c.AppendLine(")")
        End If
        Return c.ToString.TrimCrLf
    End Function

    Public Function SentenciaSQL(config As Config) As ISql
        If MaterializeInto Is Nothing Then Return UnionStatement.SentenciaSQL(config)
        Return New AnySql("SELECT * FROM " & Me.MaterializedName)
    End Function

    Friend Overloads Function Nombre() As String
        Return TableName.Name
    End Function

    Public Overloads Function Columns() As IEnumerable(Of Column)
        If UnionStatement IsNot Nothing Then Return UnionStatement.Columns() Else Return {}
    End Function

    Public Function ColumnasClave() As IEnumerable(Of String)
        Return Me.Columns.Where(Function(c) c.TieneMarcaPK).Select(Function(c) c.AliasName).ToList
    End Function

    Public Overloads Function TieneColumna(c As String) As Boolean
        For Each itm In Columns()
            If itm.AliasName.ToUpperInvariant = c.ToUpperInvariant Then Return True
        Next
        Return False
    End Function

    Public Function SentenciaMaterializada(config As Config) As SelectStm Implements IConsultaMaterializada.SentenciaMaterializada
        Return Me.UnionStatement.SelectStatement
    End Function

    Public Function UniqueConstraintColumns(config As Config) As IEnumerable(Of String) Implements IConsultaMaterializada.UniqueConstraintColumns
        Return SentenciaMaterializada(config).Columns.Where(Function(column) column.TieneMarcaPK).Select(Function(column) column.Alias).ToList
    End Function
End Class

Friend Class WithInGroup : Inherits ScriptNode
    Friend OrderBy As OrderByList
    Public Sub New(ByVal OrderBy As OrderByList)
        Me.OrderBy = OrderBy
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        Dim group = OrderBy.Items.Select(Function(i) $"{i.Code(config)}").ToList
        Return $"WITHIN GROUP (ORDER BY {group.JoinComma})"
    End Function
End Class
