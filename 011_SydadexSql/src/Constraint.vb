''' <summary>
''' Base class and concrete nodes for identity, NULL/NOT NULL, DEFAULT and FOREIGN KEY constraints
''' parsed from table scripts. A node finds the column and table it constrains by walking its
''' ancestors in the syntax tree (ColumnDefinition or Column, then CreateTable or
''' AlterTableStatement), so its results depend on where it is attached. Code writes each node back
''' as SQL according to the config. DefaultConstraint also builds ALTER TABLE ... ADD statements and
''' a guarded INFORMATION_SCHEMA check. ForeignConstraint derives its name from its key columns and
''' can convert itself into a TableConstraint. Naming is virtual: DefaultName ends at
''' ConstraintName, which is Nothing unless a subclass overrides it.
''' </summary>
Friend MustInherit Class Constraint
    Inherits ScriptNode

    Protected Sub New()
    End Sub

    ''' <summary>
    ''' Columna constrainted
    ''' </summary>
    Protected ReadOnly Property ConstrainedColumn As ColumnName
        Get
            ' Takes the column from the nearest ColumnDefinition ancestor. It falls back to a
            ' Column ancestor's ColumName when that gives nothing.
            Dim result = Me.AscendienteTipo(Of ColumnDefinition)()?.ColumnName
            If result Is Nothing Then result = Me.AscendienteTipo(Of Column)()?.ColumName
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Tabla constrainted, puede no ser la que esté inmediatamente arriba, si viene de una alter table
    ''' </summary>
    Protected ReadOnly Property ConstrainedTable As TableName
        Get
            ' Order of preference: the column's own table qualifier, then an enclosing
            ' CreateTable, then an AlterTableStatement.
            Dim result As TableName = Me.ConstrainedColumn?.TableName
            If result Is Nothing Then result = Me.AscendienteTipo(Of CreateTable)()?.TableName
            If result Is Nothing Then result = Me.AscendienteTipo(Of AlterTableStatement)()?.TableName
            Return result
        End Get
    End Property

    Public Overridable Function DefaultName(table As TableName, column As IColumn) As String
        ' The column argument is not used here, so both overloads end at ConstraintName unless a
        ' subclass overrides them.
        Return Me.DefaultName(table)
    End Function

    Public Overridable Function DefaultName(table As TableName) As String
        Return Me.ConstraintName
    End Function

    ''' <summary>
    ''' Puede devolver Null, y el parser lo que hace es trasladarse por la jerarquía sintáctica, probando
    ''' si está ConstrainedTo encabezado por un create, o por un ADD de un ALTER TABLE
    ''' </summary>
    Public Overridable Function ConstraintName() As String
        ' No explicit name by default. Subclasses such as ForeignConstraint override this.
        Return Nothing
    End Function

    Public Overridable Function IsPrimaryKey() As Boolean
        Return False
    End Function

    Public Overridable Function IsForeignKey() As Boolean
        Return False
    End Function

End Class

Friend Class ColumnConstraint
    Inherits Constraint

    Public Sub New()
    End Sub

End Class

Friend Class IdentityConstraint
    Inherits ColumnConstraint

    Private Constraint As String
    ''' <summary>
    ''' Only the three-argument constructor sets TieneSeed, which chooses between the bare keyword
    ''' and keyword(seed,increment).
    ''' </summary>
    Private TieneSeed As Boolean = False
    Private Seed As Integer
    Private Increment As Integer
    Public Sub New(constraint As String)
        Me.Constraint = constraint
    End Sub

    Public Sub New(constraint As String, seed As Integer, increment As Integer)
        Me.Constraint = constraint
        Me.TieneSeed = True
        Me.Seed = seed
        Me.Increment = increment
    End Sub

    Friend Overrides Function Code(config As Config) As SqlString
        If Me.TieneSeed Then
            ' For example, constraint "IDENTITY" with seed 1 and increment 1 gives
            ' "IDENTITY(1,1)".
            Return String.Format("{0}({1},{2})", Me.Constraint, Me.Seed, Me.Increment)
        End If
        Return Me.Constraint
    End Function

End Class

''' <summary>
''' Null, nullability, NOT null, not nullability
''' </summary>
Friend Class NullNotNullConstraint
    Inherits ColumnConstraint
    Implements INullNotNullConstraint

    Friend NullRestriction As String

    Public Sub New(texto As String)
        Me.NullRestriction = texto
    End Sub

    Public ReadOnly Property IsNotNull As Boolean Implements INullNotNullConstraint.IsNotNull
        Get
            ' Only text equal to "NOT NULL" counts as not null. Anything else, including "NULL",
            ' is nullable.
            Return Me.NullRestriction = "NOT NULL"
        End Get
    End Property

    Friend Overrides Function Code(config As Config) As SqlString
        ' Written back exactly as it was stored.
        Return Me.NullRestriction
    End Function

End Class

''' <summary>
''' DEFAULT constraints
''' </summary>
Friend Class DefaultConstraint
    Inherits ColumnConstraint

    Friend ReadOnly Expression As Expression
    ''' <summary>
    ''' Each constructor sets exactly one of Expression or Literal. Literal takes priority in Valor
    ''' and Code.
    ''' </summary>
    Private ReadOnly Literal As StringValue

    Public Sub New(expr As Expression)
        Me.Expression = expr
    End Sub

    ''' <summary>
    ''' From the parser, which hands the value untyped: an expression or a string literal.
    ''' </summary>
    Public Sub New(value As Object)
        ' Anything that is not a StringValue is cast to Expression, and CType throws
        ' InvalidCastException for any other type.
        If TypeOf value Is StringValue Then
            Me.Literal = CType(value, StringValue)
        Else
            Me.Expression = CType(value, Expression)
        End If
    End Sub

    Public Sub New(literal As StringValue)
        Me.Literal = literal
    End Sub

    Public Function Valor() As String
        ' Raw SQL text, used by ColumnDefinition.DefaultValue.
        If Me.Literal IsNot Nothing Then Return Me.Literal.SQL
        Return Me.Expression.SQL
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        ' The default value is rendered after "DEFAULT" using whichever of the literal or the
        ' expression is set.
        Dim node As ScriptNode = If(Me.Literal Is Nothing, Me.Expression, Me.Literal)
        Return String.Format("DEFAULT {0}", node.Code(config))
    End Function

    Public Function NamedDefaultConstraint(config As Config) As String
        ' The name comes from the constrained column's DefaultConstraintName. Without one, the
        ' default is written unnamed, as plain "DEFAULT value".
        Dim nameOfDefault As String = Me.ConstrainedColumn.DefaultConstraintName
        If nameOfDefault Is Nothing Then Return Me.Code(config)
        Return String.Format("CONSTRAINT {0} {1}", nameOfDefault, Me.Code(config))
    End Function

    Public Function CodeInAlterTable(config As Config) As String
        ' Produces the "... FOR column" form that ALTER TABLE ADD needs. EncorchetaSiToca decides
        ' whether the column name is bracketed.
        Return String.Format("{0} FOR {1}", Me.NamedDefaultConstraint(config), Me.ConstrainedColumn.Name.EncorchetaSiToca)
    End Function

    Public Function AlterTableCode(config As Config) As String
        ' The table comes from ConstrainedTable, so under an ALTER TABLE it is that statement's
        ' table.
        Return String.Format("ALTER TABLE {0} ADD {1}", Me.ConstrainedTable.Code(config), Me.CodeInAlterTable(config))
    End Function

    ''' <summary>
    ''' Sql: Sólo vale para Sql y MySql
    ''' </summary>
    Public Function AlterTableIfNotExistsConstraint(config As Config) As String
        Dim table As TableName = Me.ConstrainedTable
        Dim sb As New System.Text.StringBuilder
        ' The script adds the default only while INFORMATION_SCHEMA.COLUMNS shows that the column
        ' has no default yet. DbPrefix places the view in the table's database.
        sb.Append(String.Format("IF EXISTS (SELECT 1 FROM {0}INFORMATION_SCHEMA.COLUMNS WHERE ", table.DbPrefix))
        ' The schema filter is added only when the table name has a schema. Otherwise the match is
        ' by table and column name alone.
        If table.HasSchema Then
            sb.Append(String.Format("TABLE_SCHEMA='{0}' AND ", table.Schema))
        End If
        sb.AppendLine(String.Format("TABLE_NAME='{0}' AND COLUMN_NAME='{1}' AND COLUMN_DEFAULT IS NULL)", table.Name, Me.ConstrainedColumn.OnlyColumnName))
        ' The ALTER TABLE goes on the line after the IF so that it forms the IF's body.
        sb.AppendLine(Me.AlterTableCode(config))
        Return sb.ToString
    End Function

End Class

Friend Class ForeignConstraint
    Inherits Constraint
    Implements IForeignConstraint

    Friend RefColumns As RefColumns
    Friend ForeignTableName As TableName
    ''' <summary>
    ''' Nothing when no explicit key column list was parsed. Names then come from the enclosing
    ''' column or from RefColumns.
    ''' </summary>
    Private ForeignKeyColumns As ConstraintColumnList
    Friend ReadOnly OnDelete As OnDeleteOption

    Public Sub New(constraintColumnList As ConstraintColumnList, identifier As TableName, refColumns As RefColumns, onDelete As OnDeleteOption)
        Me.ForeignKeyColumns = constraintColumnList
        Me.ForeignTableName = identifier
        Me.RefColumns = refColumns
        Me.OnDelete = onDelete
    End Sub

    Public ReadOnly Property ReferencedTable As IIdentifier Implements IForeignConstraint.ReferencedTable
        Get
            Return Me.ForeignTableName
        End Get
    End Property

    Public ReadOnly Property OnDeleteOption As OnDeleteOptions Implements IForeignConstraint.OnDeleteOption
        Get
            ' A missing ON DELETE clause maps to OnDeleteOptions.None.
            Return If(Me.OnDelete Is Nothing, OnDeleteOptions.None, Me.OnDelete.Option)
        End Get
    End Property

    ''' <summary>
    ''' Tabla asignada a esta constraint
    ''' </summary>
    Public ReadOnly Property TableName As TableName
        Get
            Dim ct = Me.AscendienteTipo(Of CreateTable)()
            Dim alter = Me.AscendienteTipo(Of AlterTableStatement)()
            Dim load = Me.AscendienteTipo(Of LoadStm)()
            ' The owning table comes from the enclosing CreateTable, else from an
            ' AlterTableStatement, else from a LoadStm.
            Return If(ct IsNot Nothing, ct.TableName, If(alter IsNot Nothing, alter.TableName, load.TableName))
        End Get
    End Property

    ''' <summary>
    ''' El nombre que se va a aplicar. Se toma el declarado, o, si no lo hay, un generado por el sistema
    ''' </summary>
    Public ReadOnly Property Name As String Implements IForeignConstraint.Name
        Get
            Return GetForeignKeyName(Me.TableName)
        End Get
    End Property

    ''' <summary>
    ''' The name given to the foreign key of the table over the columns.
    ''' </summary>
    Public Function GetForeignKeyName(tableName As TableName, columns As String) As String
        ' The table name without brackets, followed by the column list in parentheses.
        Return $"FOREIGN KEY {tableName?.FullNameWithoutBrackets}({columns})"
    End Function

    ''' <summary>
    ''' REFERENCES table(columns) [ON DELETE ...] as RenreVo.
    ''' </summary>
    Private ReadOnly Property RenreVo As String
        Get
            ' Always rendered with a fresh RenreVo config, whatever config the caller is using.
            Dim cfg As New Config With {.OutputType = CodeType.RenreVo}
            Return $"REFERENCES {Me.ForeignTableName.Code(cfg)}{Me.RefColumns?.Code(cfg)} {Me.OnDelete?.Description}".Trim
        End Get
    End Property

    Public Function GetForeignKeyName(tableName As TableName) As String
        Dim columnDef = Me.AscendienteTipo(Of ColumnDefinition)()
        Dim aliasColumn = Me.AscendienteTipo(Of ColumnAlias)()
        Dim columnsString As String
        ' Column names are taken in this order: the explicit key columns joined by commas, then
        ' the enclosing ColumnAlias, then the ColumnDefinition's name, and finally the referenced
        ' column names.
        If Me.ForeignKeyColumns IsNot Nothing Then
            columnsString = String.Join(",", Me.ForeignKeyColumns.Items.Select(Function(f) f.ColumnName.Name))
        ElseIf aliasColumn IsNot Nothing Then
            columnsString = aliasColumn.Name
        ElseIf columnDef IsNot Nothing Then
            columnsString = columnDef.Name
        Else
            columnsString = Me.RefColumns.ColumnNames
        End If
        Return Me.GetForeignKeyName(tableName, columnsString)
    End Function

    Friend Overrides Function Code(config As Config) As SqlString
        Dim sb As New System.Text.StringBuilder
        If config.IsSql Then
            Dim foreignTable As SqlString = Me.ForeignTableName.Code(config)
            Dim refCols As SqlString = Me.RefColumns.Code(config)
            ' With no explicit key columns, the referenced column text is reused as the key column
            ' text.
            Dim keyColumns As String = refCols
            If Me.ForeignKeyColumns IsNot Nothing Then
                keyColumns = String.Format("({0})", Me.ForeignKeyColumns.Code(config))
            End If

            sb.Append(String.Format("FOREIGN KEY {0} REFERENCES {1}{2}", keyColumns, foreignTable, refCols))
            If Me.OnDelete IsNot Nothing Then
                sb.Append(" " & Me.OnDelete.Description)
            End If
        Else
            ' Other output types write the key list only when it is explicit, followed by the
            ' RenreVo REFERENCES clause. The final Trim drops the leading space when there is no
            ' key list.
            If Me.ForeignKeyColumns IsNot Nothing Then
                sb.Append(String.Format("FOREIGN KEY ({0})", Me.ForeignKeyColumns.Code(config)))
            End If
            sb.Append(" " & Me.RenreVo)
        End If
        Return sb.ToString.Trim
    End Function

    Public Function ToTableConstraint(columnName As String, Optional table As TableName = Nothing) As TableConstraint
        If table Is Nothing Then table = Me.ConstrainedTable
        Dim refColumnNames As String = Me.RefColumns.ColumnNames
        ' With an empty referenced list, the local column name is reused. For example, CustomerId
        ' referencing Customers with no list gives Customers(CustomerId) before bracketing.
        If refColumnNames = "" Then refColumnNames = columnName
        Dim codeString As String = String.Format("FOREIGN KEY ({0}) REFERENCES {1}({2})", columnName.EncorchetaSiToca, Me.ForeignTableName.FullName, refColumnNames.EncorchetaSiToca)
        If Me.OnDelete IsNot Nothing Then
            codeString = codeString & " " & Me.OnDelete.SQL
        End If
        ' The name follows the same column-source order as GetForeignKeyName.
        Dim foreignKeyName As String = Me.GetForeignKeyName(table)
        Return New TableConstraint(foreignKeyName, codeString)
    End Function

    Public Overrides Function ConstraintName() As String
        ' Overrides the base default of Nothing, so a foreign key always reports a generated name.
        Return Me.Name
    End Function

    Public Overrides Function IsForeignKey() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Devuelve los nombres de las columnas que referencia la foreignKey
    ''' </summary>
    Public ReadOnly Iterator Property ReferencedColumns As IEnumerable(Of String) Implements IForeignConstraint.ReferencedColumns
        Get
            ' A Nothing RefColumns yields an empty sequence.
            If Me.RefColumns IsNot Nothing Then
                For Each colName In Me.RefColumns.Names
                    Yield colName
                Next
            End If
        End Get
    End Property

End Class
