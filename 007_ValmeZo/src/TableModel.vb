' Abstract base for a table produced by a bulk action. Subclasses supply the source SQL through
' GetRenreVo. By default, SourceColumns sends that SQL to the model's data source for column
' metadata, and UpdateColumnsFromSource turns the result into Columns. CreateForeignKeySql turns a
' join into an ALTER TABLE statement against the target connection. GetSql transpiles the source
' SQL into the dialect of the model's engine.
Imports Sydadex.Sql
Imports System.Collections.Generic
Imports System.Linq

Public MustInherit Class TableModel
    Implements ITableModel

    Public Property SourceName As String Implements ITableModel.SourceName
    Public Overridable Property TargetTableName As String Implements ITableModel.TargetTableName

    ReadOnly Property Identifier As Sql.IIdentifier Implements ITableModel.Identifier
        Get
            ' Nothing while TargetTableName is Nothing.
            Return TargetTableName?.ToIdentifier
        End Get
    End Property

    ''' <summary>
    ''' Kept as the concrete JoinModel type; the private property below exposes the same sequence to
    ''' the interface, which IEnumerable covariance allows without copying.
    ''' </summary>
    Public Property Joins As IEnumerable(Of JoinModel)

    Private ReadOnly Property ITableModel_Joins As IEnumerable(Of IJoinModel) Implements ITableModel.Joins
        Get
            Return Joins
        End Get
    End Property

    ''' <summary>
    ''' Columnas que contiene la tabla
    ''' </summary>
    Public Property Columns As IEnumerable(Of ICommonTableColumn) Implements ITableModel.Columns

    Public Sub UpdateColumnsFromSource(action As BulkAction)

        ' Taken before Columns is replaced below, so it reflects the key choice in place before
        ' the refresh.
        Dim pks = Me.PrimaryKeys.ToList

        ' ToList materializes the new columns, so the IsPk changes in the loop below persist; on a
        ' deferred Select each enumeration would build fresh objects and lose them.
        Columns = SourceColumns(action).Select(Function(column) New CommonTableColumn With {.DataType = column.DataType,
                                                                                            .Name = column.Name,
                                                                                            .IsPk = column.IsPk,
                                                                                            .IsNullable = column.IsNullable,
                                                                                            .IsIdentity = column.IsIdentity}).ToList

        ' Earlier keys take priority over the source flags. Example: earlier keys {"Id"} with
        ' source columns Id (not key) and Code (key) give Id as key and Code as non-key. With no
        ' earlier keys, the source flags stay.
        If pks.Any Then
            For Each column In Columns
                column.IsPk = pks.ContainsInsensitive(column.Name)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Resolves the engine and the data source this model uses within the action, then delegates to
    ''' the overload.
    ''' </summary>
    Public Overridable Function SourceColumns(action As BulkAction) As IEnumerable(Of ColumnInfo)
        Dim engine = action.GetEngineContext(Me)
        Dim ds = action.GetDataSource(Me)
        Return Me.SourceColumns(engine, ds)
    End Function

    Public Function SourceColumns(engine As EngineContext, ds As IDataSource) As IEnumerable(Of ColumnInfo)
        ' The subclass SQL is parsed into a statement and handed to the data source, which reports
        ' the columns it would return.
        Return ds.GetColumnsInfos(GetRenreVo().ToQueryStatement, engine)
    End Function

    Public Function CreateForeignKeySql(bulk As BulkAction, join As JoinModel, engine As EngineContext) As String

        ' Matches the join's parent name against the identifiers of the bulk action's tables;
        ' FirstOrDefault yields Nothing when no table matches.
        Dim parentTable = bulk.Tables.Where(Function(t) t.Identifier.IsTableNameEquivalent(join.ParentName.ToIdentifier)).FirstOrDefault

        Dim tableName = bulk.GetIdentifier(Me)
        Dim parentTableName = bulk.GetIdentifier(parentTable)

        Dim ds = bulk.GetTargetConnection(engine)

        Dim joinColumns As String = join.UsingColumnsTable.EmptyIfNull.Select(Function(col) col.Encorcheta).JoinComma
        ' Parent columns are the parent table's primary keys as read from the target connection;
        ' SQL pairs them with the join columns by position, so both lists must have the same order
        ' and count.
        Dim parentColumns As String = ds.GetTableInfo(parentTableName).PrimaryKeys.EmptyIfNull.Select(Function(col) col.Encorcheta).JoinComma

        Dim FK = $"ALTER TABLE {tableName.FullName} ADD IF NOT EXISTS FOREIGN KEY ({joinColumns}) REFERENCES {parentTableName.FullName}({parentColumns})"

        Return FK
    End Function

    Public MustOverride Function GetRenreVo() As String


    Function GetSql(dataModel As BulkAction) As String
        Dim engine = dataModel.GetEngineContext(Me)
        Dim dialect = engine?.Connection.GetSqlDialect()
        ' Single throws unless transpiling yields exactly one statement; a missing engine leaves
        ' the dialect Nothing.
        Return GetRenreVo.Transpile(dialect, engine).Single
    End Function

    Public Overridable Function IsLocal(dataModel As BulkAction)
        ' Default for models without their own check; QueryTableModel overrides it.
        Return True
    End Function

End Class
