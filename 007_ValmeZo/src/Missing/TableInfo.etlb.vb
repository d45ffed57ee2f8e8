Imports Sydadex.Sql

' Members of TableInfo the ETL editor's table node and table panels call (refresh, row descriptions), and the table
' model it is for the data model diagrams of a database or schema (SchemaInfo/DbInfo give their TableInfos as
' IDataModel.Tables; 009's ExtensionesDeTableModel tells a TableInfo among the ITableModels).
Partial Public Class TableInfo
    Implements ITableModel

    ''' <summary>Drops what was read of the table (columns, indexes, foreign keys, constraints): the next use reads it again.</summary>
    Public Sub ForgetAll()
        _Columns = Nothing
        _Indexes = Nothing
        _ForeignKeys = Nothing
        _Constraints = Nothing
    End Sub

    ''' <summary>Drops the constraints read: the next GetConstraints reads them again.</summary>
    Public Sub ForgetConstraints()
        _Constraints = Nothing
    End Sub

    ''' <summary>
    ''' The table's rows, each described by the table's DESCRIPTION_EXPRESSION extended property.
    ''' </summary>
    Public ReadOnly Property RowDescriptions As List(Of RowDescription)
        Get
            Return GetRowDescriptions(DataSource.GetExtendedPropertyOnTable(Of String)(Identifier, "DESCRIPTION_EXPRESSION"))
        End Get
    End Property

    ''' <summary>
    ''' The table's rows with the expression (RenreVo, over the table's columns) as their description,
    ''' keyed by the primary key; no expression leaves the description empty.
    ''' </summary>
    Public Function GetRowDescriptions(descriptionExpression As String) As List(Of RowDescription)
        Dim description = If(String.IsNullOrWhiteSpace(descriptionExpression), "NULL", descriptionExpression.ToExpression(Nothing).RenreVo)
        Dim rows = DataSource.ExecuteQuery($"SELECT *, {description} AS DESCRIPTION_EXPRESSION FROM {Identifier.FullName}")
        Dim keys = PrimaryKeys.ToList
        Return rows.Rows.Cast(Of DataRow).Select(Function(r) New RowDescription(Me, r) With {.PrimaryKeys = keys}).ToList
    End Function

#Region "ITableModel"

    Private _SourceName As String
    ''' <summary>The data source the table is read from, unless one is named.</summary>
    Private Property ITableModel_SourceName As String Implements ITableModel.SourceName
        Get
            Return If(_SourceName, DataSource?.Name)
        End Get
        Set(value As String)
            _SourceName = value
        End Set
    End Property

    Private Property ITableModel_TargetTableName As String Implements ITableModel.TargetTableName
        Get
            Return FullTableName
        End Get
        Set(value As String)
            Dim id = value.ToIdentifier
            SchemaName = id.Schema
            TableName = id.Name
        End Set
    End Property

    Private ReadOnly Property ITableModel_Identifier As IIdentifier Implements ITableModel.Identifier
        Get
            Return Identifier
        End Get
    End Property

    ''' <summary>Its foreign keys, each a join to the table it references.</summary>
    Private ReadOnly Property ITableModel_Joins As IEnumerable(Of IJoinModel) Implements ITableModel.Joins
        Get
            Return GetForeignKeys()
        End Get
    End Property

    Private Property ITableModel_Columns As IEnumerable(Of ICommonTableColumn) Implements ITableModel.Columns
        Get
            Return GetColumns()
        End Get
        Set(value As IEnumerable(Of ICommonTableColumn))
            SetColumns(value.EmptyIfNull.OfType(Of ColumnInfo))
        End Set
    End Property

#End Region

End Class
