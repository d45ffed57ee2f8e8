' Lists the primary, business and foreign keys of each model as rows of the model_keys view,
' filtered by model name through Filter. Without a usable ETL context, the first Table overload
' filters the keys already held in project.ModelKeys. With an ETL context, the second overload
' filters the statements and rebuilds the keys through Keys. Keys groups statements by model name
' and uses ModelsSydadexView.MainStatement and AllColumns to choose the main statement and gather
' columns. ToTable then writes each key as a row in the EmptyTable schema.
Imports System.Data
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

<[Name]("Sydadex$model_keys")> _
Public Class ModelKeysSydadexView
    Inherits ProjectCodeCronoView
    Implements StableSydadexView

    Public Const PrimaryKeyType As String = "PRIMARY KEY"
    Public Const BusinessKeyType As String = "BUSINESS KEY"
    Public Const ForeignKeyType As String = "FOREIGN KEY"

    Public Const ViewName As String = "sydadex.model_keys"
    Public Const ModelColumnName As String = "model"
    Public Const KeyTypeColumnName As String = "key_type"
    Public Const NameColumnName As String = "name"
    Public Const ColumnsColumnName As String = "columns"
    Public Const ReferencedModelColumnName As String = "referenced_model"
    Public Const ReferencedColumnsColumnName As String = "referenced_columns"

    Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

    ''' <summary>
    ''' Pattern handed to FilterPatterns or ModelStatementsCronoView.Filtered; in the first Table
    ''' overload it is matched against each key's Model.
    ''' </summary>
    <[IndexAttribute](0)> Public Property Filter As String

    ''' <summary>
    ''' Six string columns whose order must match the row arrays built in ToTable.
    ''' </summary>
    Public Overrides ReadOnly Property EmptyTable As Data.DataTable
        Get
            Dim t As New DataTable()

            t.AddColumn(Of String)(ModelColumnName)
            t.AddColumn(Of String)(KeyTypeColumnName)
            t.AddColumn(Of String)(NameColumnName)
            t.AddColumn(Of String)(ColumnsColumnName)
            t.AddColumn(Of String)(ReferencedModelColumnName)
            t.AddColumn(Of String)(ReferencedColumnsColumnName)

            Return t
        End Get
    End Property

    Public Overrides Function Table(project As ProjectParseResult) As Data.DataTable
        Dim matcher As New FilterPatterns(Filter)

        Dim result = (From k In project.ModelKeys
                       Where matcher.Matches(k.Model))

        Return ToTable(result)
    End Function

    Public Overrides Function Table(project As ProjectParseResult, context As TranspileContext) As DataTable
        Dim options = TryCast(context?.EngineContext, EngineContext)?.EtlOptions
        ' A null context, an EngineContext of another type, or missing EtlOptions all fall back to
        ' the precomputed keys.
        If options Is Nothing Then Return Table(project)

        Dim matcher As New FilterPatterns(Filter)

        ' Filtering happens on statements here, before any key is derived.
        Dim statements = ModelStatementsCronoView.Filtered(project.ModelStatements, Filter)

        Dim modelKeys = Keys(statements, options)

        Return ToTable(modelKeys)
    End Function

    ''' <summary>
    ''' ⚂🖅 Derives the structural keys of each model from its main
    ''' <c>@Model</c> statement: the primary key, the business key,
    ''' and every foreign key.
    ''' </summary>
    Public Shared Function Keys(statements As IEnumerable(Of ProjectModel), Optional options As IEtlOptions = Nothing) As List(Of ModelKey)
        Dim result As New List(Of ModelKey)()

        Dim comparer = StringComparer.OrdinalIgnoreCase

        ' Grouping ignores case, so "Sales" and "SALES" form one model whose keys carry the main
        ' statement's Name.
        For Each g In statements.GroupBy(Function(m) m.Name, comparer)
            Dim mainStatement = ModelsSydadexView.MainStatement(g)

            Dim model = mainStatement.Statement.Model()

            Dim columns = ModelsSydadexView.AllColumns(g, mainStatement)

            ' Main-statement columns come first from AllColumns, so with "Id" and "ID" the
            ' case-insensitive Distinct keeps the main statement's spelling.
            Dim pk = columns.Where(Function(c) c.IsPK()).Select(Function(c) c.Name().Desencorcheta()).Distinct(comparer).ToList()

            ' A key is emitted only when it has at least one column, so a model without PK tags
            ' gets no primary key row.
            If pk.Count > 0 Then
                result.Add(New ModelKey(mainStatement.Name, PrimaryKeyType, model.TablePrimaryKeyName(), pk, Nothing, New List(Of String)))
            End If

            Dim bk = BusinessKeyColumns(g, mainStatement, options)
            If bk.Count > 0 Then
                result.Add(New ModelKey(mainStatement.Name, BusinessKeyType, model.TableBusinessKeyName(), bk, Nothing, New List(Of String)))
            End If

            ' Fresh per model and case-insensitive: a later FK column that produces an already
            ' used name is dropped, and the first one wins.
            Dim usedNames As New HashSet(Of String)(comparer)

            For Each column In columns.Where(Function(col) col.ForeignKey?.ReferencedTable IsNot Nothing)
                Dim fk = column.ForeignKey

                Dim localColumns As List(Of String)
                ' A null or empty FK column list means the foreign key covers just this column.
                If Not fk.Columns.EmptyIfNull().Any() Then
                    localColumns = New List(Of String)
                    localColumns.Add(column.Name())
                Else
                    localColumns = fk.Columns.ToList()
                End If

                ' Local columns are joined with "," and no space, e.g. "a,b", before the name is
                ' generated.
                Dim fkName = fk.GetForeignKeyName(model, String.Join(",", localColumns))

                If usedNames.Add(fkName) Then
                    result.Add(New ModelKey(mainStatement.Name,
                                            ForeignKeyType,
                                            fkName,
                                            Unbracketed(localColumns),
                                            fk.ReferencedTable.FullName,
                                            Unbracketed(fk.ReferencedColumns.EmptyIfNull())))
                End If
            Next
        Next

        ' For each model, rows come in the order primary key, business key, then foreign keys in
        ' column order.
        Return result
    End Function

    ''' <summary>
    ''' ⚂🖅 Business key columns of a model, built by collecting every
    ''' column marked with the <c>BK</c> tag across its statements.
    ''' When the model uses an incremental LOAD and an ETL option for
    ''' a date column is configured, that column is appended to the
    ''' business key columns, if they do not already contain it.
    ''' </summary>
    Public Shared Function BusinessKeyColumns(statements As IEnumerable(Of ProjectModel), main As ProjectModel, options As IEtlOptions) As List(Of String)
        Dim comparer = StringComparer.OrdinalIgnoreCase

        ' Materialized because the statements are enumerated twice, once by AllColumns and once by
        ' the incremental-load check.
        Dim list = statements.ToList()

        Dim bk = ModelsSydadexView.AllColumns(list, main).Where(Function(c) c.IsBk()).Select(Function(c) c.Name().Desencorcheta()).Distinct(comparer).ToList()

        ' Without any BK-tagged column the date column is never added, even for an incremental
        ' load.
        If bk.Count = 0 Then
            Return bk
        End If

        Dim dateColumn = If(options IsNot Nothing, options.StartDateColumnName, Nothing)

        ' Any statement of the model can trigger this, not only the main one; a statement without
        ' a LOAD is treated as not incremental.
        If list.Any(Function(m)
                        Dim load = ModelColumnsSydadexView.ModelLoadOf(m.Statement)
                        If load Is Nothing Then Return False
                        Return load.EtlType = EtlType.Incremental
                    End Function) _
            AndAlso Not String.IsNullOrEmpty(dateColumn) _
            AndAlso Not bk.Contains(dateColumn, comparer) Then

            ' Appended at the end: bk ["CustomerId"] with "LoadDate" gives ["CustomerId",
            ' "LoadDate"], while an existing "loaddate" leaves the list unchanged.
            bk.Add(dateColumn)
        End If

        Return bk
    End Function

    ''' <summary>
    ''' Applies Desencorcheta to every name and returns a new list; names must not be null, so
    ''' callers pass EmptyIfNull for referenced columns.
    ''' </summary>
    Public Shared Function Unbracketed(names As IEnumerable(Of String)) As List(Of String)
        Return (From n In names Select n.Desencorcheta()).ToList()
    End Function

    Public Shared Function ToTable(keys As IEnumerable(Of ModelKey)) As DataTable
        ' An instance is created only to reuse the EmptyTable schema.
        Dim result = New ModelKeysSydadexView().EmptyTable

        For Each k In keys
            result.Rows.Add(New Object() {
                k.Model,
                k.KeyType,
                k.Name,
                String.Join(", ", k.Columns),
                If(CObj(k.ReferencedModel), DBNull.Value),
                If(k.ReferencedColumns.Count <> 0, CObj(String.Join(", ", k.ReferencedColumns)), DBNull.Value)
            })
        Next

        Return result
    End Function
End Class
