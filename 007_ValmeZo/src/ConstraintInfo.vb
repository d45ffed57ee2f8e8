' Column metadata for database tables, built three ways: from a query column, from a schema column
' definition, or from a metadata row. ColumnInfo turns that metadata into SQL fragments and
' readable descriptions, and finds its indexes and foreign keys through the owning TableInfo. It
' also compares itself with a goal column and lists the differences. Create reads every column
' from a data source, with an optional filter, and orders them by schema, table and position.
' ConstraintColumnsInfo holds the row fields for one column of a named constraint.
Imports Sydadex.Sql

Public Class ColumnInfo
    Inherits ItemInfo
    Implements ICommonTableColumn, ITableColumn

    ''' <summary>
    ''' Written in place of the SQL type by ColumnRenreVo when the column is an identity.
    ''' </summary>
    Public Const AutoincrementDataType As String = "autoincrement"

    'Se recupera con la vista columnas, cuando se crea la tabla al leer el INFORMATION_SCHEMA.
    Public Property DatabaseName As String
    Public Property SchemaName As String
    Public Property TableName As String

    Private _ColumnName As String
    ''' <summary>The column_name of the metadata row (ItemInfo fills each property named as a row column); Name reads it.</summary>
    Public Property ColumnName As String
        Get
            Return _ColumnName
        End Get
        Set(value As String)
            _ColumnName = value
        End Set
    End Property
    ''' <summary>
    ''' Name and ColumnName share the backing field _ColumnName, so setting either one changes both.
    ''' </summary>
    Public Property Name As String Implements ICommonTableColumn.Name, ITableColumn.Name
        Get
            Return _ColumnName
        End Get
        Set(value As String)
            _ColumnName = value
        End Set
    End Property

    Public Property IsPrimaryKey As Boolean Implements ICommonTableColumn.IsPk
    ''' <summary>
    ''' The callers' name for IsPrimaryKey (the row column is is_primary_key).
    ''' </summary>
    Public Property IsPk As Boolean
        Get
            Return IsPrimaryKey
        End Get
        Set(value As Boolean)
            IsPrimaryKey = value
        End Set
    End Property
    Public Property Position As Integer
    '** Valors per defecte no sería un simple object, perque ha d'ésser una constant! 
    Public Property ColumnDefault As Object
    Public Property DefaultConstraintName As String
    Public Property IsNullable As Boolean Implements ICommonTableColumn.IsNullable
    Public Property DataType As String Implements ICommonTableColumn.DataType
    Public Property MaximumLength As Integer
    Public Property NumericPrecision As Integer
    Public Property IsIdentity As Boolean Implements ICommonTableColumn.IsIdentity
    Public Property CollationName As String
    Public Property NumericScale As Integer
    Public Property Guid As String Implements ITableColumn.Guid



    'Ho implemento explícitament. Amb el nou compilador llegeix Table del Common.TableColumn.
    ' Com que es JsonIgnore, considera que no és accesible amb l'analitzador de diccionari.
    <System.Text.Json.Serialization.JsonIgnore>
    Private Property ITableColumn_Table As Sql.ITable Implements Sql.ITableColumn.Table

    ''' <summary>
    ''' A public field rather than a property. IsBk, Index, DataSource and the foreign-key lookups
    ''' tolerate it being Nothing. AlterTableSetNotNullSql and DropSql read it without a null check,
    ''' so it must be set before they are called.
    ''' </summary>
    Public Table As TableInfo
    ''' <summary>
    ''' Assigned only by the row constructor. After the other two constructors it is still Nothing
    ''' when FullSqlType passes it on.
    ''' </summary>
    Private SqlDialect As Sql.SqlDialect


    <System.Text.Json.Serialization.JsonIgnore>
    Public ReadOnly Property DataSource As Sql.IDataSource
        Get
            Return Table?.DataSource
        End Get
    End Property

    ''' <summary>
    ''' The name comes from the alias, and the type is the SQL Server form of the query column's
    ''' data type, or Nothing when it has none. IsNullable keeps its default of False.
    ''' </summary>
    Public Sub New(queryColumn As QueryColumn)
        MyBase.New(Nothing)
        Name = queryColumn.Alias

        Dim type = queryColumn.DataType
        DataType = type?.SqlServerType

        IsPrimaryKey = queryColumn.IsKey
    End Sub
    Public ReadOnly Property IsEtlColumn As Boolean
    Public ReadOnly Property DefinitionColumn As Sql.IColumn

    ''' <summary>
    ''' Keeps the schema column as DefinitionColumn, and the isEtlColumn flag changes how IsIndex
    ''' and Descripcion decide. Nullability is the inverse of IsNotNull.
    ''' </summary>
    Public Sub New(schemaColumn As Sql.IColumn, isEtlColumn As Boolean)
        MyBase.New(Nothing)
        _DefinitionColumn = schemaColumn
        _IsEtlColumn = isEtlColumn
        Name = schemaColumn.Name
        DataType = schemaColumn.ColumnDataType
        IsPrimaryKey = schemaColumn.IsPK()
        IsNullable = Not schemaColumn.IsNotNull()
    End Sub

    Public Sub New(row As DataRow)
        MyBase.New(row)
        ' The dialect is read from the same row the base constructor receives. FullSqlType later
        ' uses it to parse and to name the type.
        SqlDialect = Me.Row.GetSqlDialect()
    End Sub

    Public ReadOnly Property FullSqlType As String
        Get
            ' Length, precision and scale are combined with DataType, so two columns with the same
            ' DataType can give different full names.
            Dim type = DataType.ToDataType(SqlDialect, MaximumLength, NumericPrecision, NumericScale)
            Return type.DialectFullName(SqlDialect)
        End Get
    End Property


    ''' <summary>
    ''' The definition column wins when present. Otherwise the column name of the table's BK index
    ''' is compared with Name. With no table or index the left side is Nothing, which VB string
    ''' comparison treats as empty, so the result is False for any non-empty Name.
    ''' </summary>
    Public ReadOnly Property IsBk As Boolean
        Get
            If DefinitionColumn IsNot Nothing Then Return DefinitionColumn.IsBk

            Dim ixBk = Table?.BkIndex
            Return ixBk?.ColumnName = Name
        End Get
    End Property

    ''' <summary>
    ''' Only single-column indexes are considered, and the first whose column equals Name is
    ''' returned. With no Table the sequence is empty and the result is Nothing.
    ''' </summary>
    Public Function Index() As IndexInfo
        Return (Table?.Indexes).EmptyIfNull().Where(
            Function(ix) ix.ColumnsCount = 1 AndAlso ix.ColumnName = Name).FirstOrDefault
    End Function

    Public Function IsIndex() As Boolean
        ' An ETL column with a definition is judged by the definition's unique or non-unique
        ' flags, not by the table's actual indexes.
        If IsEtlColumn AndAlso DefinitionColumn IsNot Nothing Then
            Return DefinitionColumn.IsUnique OrElse DefinitionColumn.IsNonUnique
        End If

        Return Index() IsNot Nothing
    End Function
    Public Function UniqueIndexType() As String
        ' Returns Nothing when there is no single-column index. ColumnRenreVo's SkipNulls then
        ' drops that entry.
        If Index() Is Nothing Then Return Nothing
        Return If(Index().IsUnique, "UNIQUE", "NONUNIQUE")
    End Function

    Public Function AllForeignKeys() As IEnumerable(Of ForeignKey)
        ' Matches case-insensitively and includes composite keys, unlike ForeignKey and
        ' ForeignKeyInfo, which take only single-column keys with an exact name match.
        Return (Table?.GetForeignKeys()).EmptyIfNull().Where(
            Function(ix) ix.ColumnNames.ContainsInsensitive(Name)).ToList
    End Function

    Public Function ForeignKey() As ForeignKey
        Dim fk = (Table?.GetForeignKeys()).EmptyIfNull().Where(
            Function(ix) ix.ColumnNames.Count = 1 AndAlso ix.ColumnNames.Single = Name).FirstOrDefault
        Return If(fk Is Nothing, Nothing, New ForeignKey(fk))
    End Function

    ''' <summary>
    ''' Uses the same single-column rule as ForeignKey but calls the logger overload and returns the
    ''' match without wrapping it. Differences relies on this form.
    ''' </summary>
    Public Function ForeignKeyInfo(logger As Logger) As ForeignKeyInfo
        Return (Table?.GetForeignKeys(logger)).EmptyIfNull().Where(
            Function(ix) ix.Columns.Count = 1 AndAlso ix.Columns.Single.ColumnName = Name).FirstOrDefault
    End Function

    ''' <summary>
    ''' A column that belongs only to a composite foreign key gives False here.
    ''' </summary>
    Function IsFK() As Boolean
        Return ForeignKey() IsNot Nothing
    End Function

    Public Function NullNotNull() As String
        Return If(IsNullable, "NULL", "NOT NULL")
    End Function

    Public Function AlterTableSetNotNullSql() As String
        Return $"ALTER TABLE {Table.FullTableName} ALTER COLUMN [{Name}] {FullSqlType} NOT NULL"
    End Function

    ''' <summary>
    ''' For ETL columns the nullability text is added only when the definition carries an explicit
    ''' null or not-null constraint. Other columns add "NULL" only when nullable and nothing
    ''' otherwise. If every entry is null, only Name is returned.
    ''' </summary>
    Public Function Descripcion() As String
        Dim propertiesList As New List(Of String)
        If IsPrimaryKey Then propertiesList.Add("PK")
        propertiesList.Add(DataType)

        If IsEtlColumn Then
            With DefinitionColumn
                If .NullNotNullConstraint IsNot Nothing Then propertiesList.Add(NullNotNull)
            End With
        ElseIf IsNullable Then
            propertiesList.Add("NULL")
        End If

        Return If(propertiesList.SkipNulls.IsEmpty, Name, $"{Name} {propertiesList.SkipNulls.JoinComma().Entreparentesis}")
    End Function

    Public Function LongDescription() As String
        Dim stringsList As New List(Of String)
        stringsList.Add(NameWithDataType)
        ' IsIndex can be True from the definition flags while no table index matches, so Index()
        ' may be Nothing here. SkipNulls removes that entry.
        If IsIndex() Then stringsList.Add(Index()?.SqlDescription)
        If IsFK() Then stringsList.Add(ForeignKey().SqlDescription)
        Return stringsList.SkipNulls.JoinLines
    End Function

    ''' <summary>
    ''' An identity writes the autoincrement literal instead of FullSqlType. A primary key
    ''' suppresses both the unique-index marker and NOT NULL, and a nullable non-key column adds no
    ''' nullability word.
    ''' </summary>
    Public Function ColumnRenreVo() As String
        Dim stringsList As New List(Of String)({Name.EncorchetaSiToca})

        If IsIdentity Then
            stringsList.Add(AutoincrementDataType)
        Else
            stringsList.Add(FullSqlType)
        End If

        If IsPrimaryKey Then
            stringsList.Add("PRIMARY KEY")
        Else
            stringsList.Add(UniqueIndexType)
            If Not IsNullable Then stringsList.Add("NOT NULL")
        End If

        Return stringsList.SkipNulls.JoinSpace
    End Function

    Public Function NameWithDataType() As String
        Dim stringList As New List(Of String)({Name, FullSqlType})
        If IsIdentity Then stringList.Add("IDENTITY")
        stringList.Add(NullNotNull())
        ' DEFAULT is added only when a default constraint name exists. The text shown is
        ' ColumnDefault, which is empty when ColumnDefault is Nothing.
        If Not DefaultConstraintName.IsNullOrEmpty Then stringList.Add($"DEFAULT {ColumnDefault?.ToString()}".NoTranslate)

        Return stringList.JoinSpace()
    End Function

    Friend Function NeedsAlteration(table As TableInfo, goalColumn As Sql.IColumn, engine As EngineContext) As Boolean
        Return Differences(table, goalColumn, engine).Count > 0
    End Function

    ''' <summary>
    ''' Both types are parsed as SQL Server regardless of the SqlDialect field. If the goal type is
    ''' undefined under that dialect, it is parsed again without one.
    ''' </summary>
    Public Function Differences(table As Common.TableInfo, goalColumn As Sql.IColumn, engine As EngineContext) As List(Of ColumnDifference)
        Dim engineLogger = engine.Logger
        Dim dialect = Sydadex.Sql.SqlDialect.SqlServer

        Dim tableId As Sql.IIdentifier = table.Identifier
        ' The index is looked up by the default index name derived from the table identifier and
        ' Name, not through Index().
        Dim ix As IndexInfo = table.FindIndex(tableId.DefaultIndexName(Name), engineLogger)

        Dim goalDType = goalColumn.ColumnDataType.ToDataType(dialect)
        If TypeOf goalDType.TypeName Is Sql.UndefinedTypeName Then
            goalDType = goalColumn.ColumnDataType()?.ToDataType()
        End If
        Dim thisDType = FullSqlType.ToDataType(dialect)

        Dim differencesList As New List(Of ColumnDifference)

        If Not thisDType.IsSameDataType(goalDType) Then differencesList.Add(ColumnDifference.DataType)
        If goalColumn.NullNotNull() <> NullNotNull() Then differencesList.Add(ColumnDifference.Nullability)
        ' Nothing and empty are treated alike on both sides, so a missing index matches a goal
        ' with no unique index type.
        If goalColumn.UniqueIndexType().EmptyIfNull <> (ix?.UniqueIndexType()).EmptyIfNull Then differencesList.Add(ColumnDifference.UniqueIndex)
        ' Only the presence of a default is compared, not its value.
        If (goalColumn.DefaultValue IsNot Nothing) <> (DefaultConstraintName IsNot Nothing) Then differencesList.Add(ColumnDifference.DefaultValue)

        Dim thisFk = ForeignKeyInfo(engineLogger)
        ' With no single-column foreign key here, there is a difference exactly when the goal is a
        ' foreign key. Otherwise the existing key's NeedsAlteration decides.
        If If(thisFk Is Nothing, goalColumn.IsFK, thisFk.NeedsAlteration(table, goalColumn)) Then differencesList.Add(ColumnDifference.ForeignKey)
        Return differencesList
    End Function

    Public Function DropSql() As String
        Return Table.Identifier.DropColumnSql(Name)
    End Function

    Public Function IsFromTable(tableId As Sql.IIdentifier) As Boolean
        ' The schema is omitted when empty. For example, SchemaName "dbo" and TableName "T" give
        ' "[dbo].[T]", and TableName "T" alone gives "[T]". Equivalence is decided by
        ' IsTableNameEquivalent.
        Dim schemaAndTable = If(SchemaName.IsNullOrEmpty,
                                $"[{TableName}]",
                                $"[{SchemaName}].[{TableName}]")
        Return schemaAndTable.ToIdentifier.IsTableNameEquivalent(tableId)
    End Function

    <System.Text.Json.Serialization.JsonIgnore> Public ReadOnly Property NetType As Type
        Get
            Dim tipoBase = DataType.ToDataType.NetType()
            ' A nullable column with a value type becomes Nullable(Of T) unless the type is
            ' already nullable, so Integer becomes Nullable(Of Integer). Reference types such as
            ' String stay unchanged.
            If IsNullable AndAlso tipoBase.IsValueType AndAlso Nullable.GetUnderlyingType(tipoBase) Is Nothing Then
                Return GetType(Nullable(Of )).MakeGenericType(tipoBase)
            Else
                Return tipoBase
            End If
        End Get
    End Property

    <System.Text.Json.Serialization.JsonIgnore>
    Public ReadOnly Property TypescriptType As String
        Get
            ' Both this and JsonSchemaObject derive from NetType, so nullability carries into the
            ' TypeScript and JSON schema output.
            Return NetType.TypescriptType
        End Get
    End Property

    <System.Text.Json.Serialization.JsonIgnore>
    Public ReadOnly Property JsonSchemaObject As Text.Json.Nodes.JsonObject
        Get
            Return NetType.ToJsonSchemaObject
        End Get
    End Property

    <System.Text.Json.Serialization.JsonIgnore>
    Public Property Expression As Sql.IExpression Implements ITableColumn.Expression

    Public Shared Function RenreVo() As String
        ' The select-all text over ColumnsCronoView. Create builds on it.
        Return ColumnsCronoView.Identifier.SelectAllSql(Nothing)
    End Function

    Shared Function Create(ds As Sql.IDataSource, filter As String, logger As Logger) As IEnumerable(Of ColumnInfo)
        Dim queryCategory = String.Format(Language.Literals.ReadMetadataColonParameter, "crono.columns")

        Dim sqlText = RenreVo()
        ' When a filter is given, a "SELECT WHERE" line carrying it is placed before the select
        ' text.
        If filter IsNot Nothing Then sqlText = $"SELECT WHERE {filter}{vbCrLf}{sqlText}".NoTranslate
        Dim query = sqlText.ToQueryStatement(queryCategory)

        ' Each row becomes a ColumnInfo through the row constructor. Results are sorted by schema,
        ' table and position, then materialized into a list.
        Return ds.ExecuteQuery(query).
            DataRows.
            Select(
            Function(row) New With {row, .item = New ColumnInfo(row)}).
            OrderBy(
            Function(a) a.item.SchemaName).
            ThenBy(
            Function(a) a.item.TableName).
            ThenBy(
            Function(a) a.item.Position).
            Select(
            Function(a) a.item).
            ToList
    End Function
End Class

''' <summary>
''' Holds one column of a named constraint together with its position. The constructor only passes
''' the row to the base class.
''' </summary>
Public Class ConstraintColumnsInfo
    Inherits ItemInfo

    Public Property DatabaseName As String
    Public Property SchemaName As String
    Public Property TableName As String
    Public Property ConstraintName As String
    Public Property ColumnName As String
    Public Property Position As Integer

    Public Sub New(row As DataRow)
        MyBase.New(row)

    End Sub
End Class
