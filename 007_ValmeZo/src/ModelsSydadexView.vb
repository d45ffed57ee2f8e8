' Builds the models view, with one row per model name (matched case-insensitively) taken from its
' main statement. The row adds primary and business key columns and the number of statements. Both
' Table overloads filter statements through ModelStatementsCronoView.Filtered. Only the context
' overload passes EtlOptions, which can add a date column to business_key through
' ModelKeysSydadexView.BusinessKeyColumns. MainStatement and AllColumns are also used by the
' model_keys view.
Imports System.Data
Imports System.IO
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

<[Name]("Sydadex$models")> _
Public Class ModelsSydadexView
    Inherits ProjectCodeCronoView
    Implements StableSydadexView

    Public Const ViewName As String = "sydadex.models"
    Public Const ModelColumnName As String = "model"
    Public Const LoadTypeColumnName As String = "load_type"
    Public Const StatementTypeColumnName As String = "statement_type"
    Public Const ProcedureNameColumnName As String = "procedure_name"
    Public Const PathColumnName As String = "path"
    Public Const LineColumnName As String = "line"
    Public Const ColumnsCountColumnName As String = "columns_count"
    Public Const PrimaryKeyColumnName As String = "primary_key"
    Public Const BusinessKeyColumnName As String = "business_key"
    Public Const StatementsCountColumnName As String = "statements_count"

    Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

    <[IndexAttribute](0)> Public Property Filter As String

    ''' <summary>
    ''' Ten columns, with a nullable line number; the order must match the row array in ToTable.
    ''' </summary>
    Public Overrides ReadOnly Property EmptyTable As Data.DataTable
        Get
            Dim t As New DataTable()

            t.AddColumn(Of String)(ModelColumnName)
            t.AddColumn(Of String)(LoadTypeColumnName)
            t.AddColumn(Of String)(StatementTypeColumnName)
            t.AddColumn(Of String)(ProcedureNameColumnName)
            t.AddColumn(Of String)(PathColumnName)
            t.AddColumn(Of Integer?)(LineColumnName)
            t.AddColumn(Of Integer)(ColumnsCountColumnName)
            t.AddColumn(Of String)(PrimaryKeyColumnName)
            t.AddColumn(Of String)(BusinessKeyColumnName)
            t.AddColumn(Of Integer)(StatementsCountColumnName)

            Return t
        End Get
    End Property

    Public Overrides Function Table(project As ProjectParseResult) As Data.DataTable
        Dim statements = ModelStatementsCronoView.Filtered(project.ModelStatements, Filter)
        Return ToTable(statements)
    End Function

    Public Overrides Function Table(project As ProjectParseResult, context As TranspileContext) As DataTable
        ' Options may be Nothing here, which ToTable accepts, so no fallback is needed.
        Dim options = TryCast(context?.EngineContext, EngineContext)?.EtlOptions

        Dim statements = ModelStatementsCronoView.Filtered(project.ModelStatements, Filter)
        Return ToTable(statements, options)
    End Function

    ''' <summary>
    ''' ⚂🖅 The main <c>@Model</c> statement: the one with the most columns.
    ''' </summary>
    Public Shared Function MainStatement(statements As IEnumerable(Of ProjectModel)) As ProjectModel
        ' The strict ">" keeps the first of equal candidates: counts 3, 5, 5 pick the second
        ' statement, and an empty sequence returns Nothing.
        Dim main As ProjectModel = Nothing

        For Each s In statements
            If main Is Nothing OrElse s.ColumnsCount > main.ColumnsCount Then
                main = s
            End If
        Next

        Return main
    End Function

    Public Shared Function ToTable(statements As IEnumerable(Of ProjectModel), Optional options As IEtlOptions = Nothing) As DataTable
        Dim result = New ModelsSydadexView().EmptyTable

        ' GroupBy never yields an empty group, so the main statement is never Nothing inside this
        ' loop.
        For Each g In statements.GroupBy(Function(m) m.Name, StringComparer.OrdinalIgnoreCase)
            Dim statement = ModelsSydadexView.MainStatement(g)

            ' Values must follow the EmptyTable column order; the final g.Count() fills
            ' statements_count.
            result.Rows.Add(New Object() {
                statement.Name,
                statement.LoadType,
                statement.StatementType,
                If(statement.ProcedureName Is Nothing, DBNull.Value, CObj(statement.ProcedureName)),
                statement.Path,
                If(statement.Line Is Nothing, DBNull.Value, CObj(statement.Line.Value)),
                statement.ColumnsCount,
                KeyColumns(g, statement, Function(c) c.IsPK()),
                JoinOrNull(ModelKeysSydadexView.BusinessKeyColumns(g, statement, options)),
                g.Count()
                })
        Next

        Return result
    End Function

    Private Shared Function KeyColumns(statements As IEnumerable(Of ProjectModel), main As ProjectModel, isKey As Func(Of IColumn, Boolean)) As Object
        ' Primary key names are kept as returned by Name(), whereas business key names go through
        ' Desencorcheta.
        Dim names = AllColumns(statements, main).Where(isKey).Select(Function(c) c.Name()).Distinct(StringComparer.OrdinalIgnoreCase).ToList()

        Return JoinOrNull(names)
    End Function

    Private Shared Function JoinOrNull(names As List(Of String)) As Object
        ' An empty list becomes DBNull, so the cell is null rather than an empty string.
        If names.Count = 0 Then Return DBNull.Value

        Return String.Join(", ", names)
    End Function

    Public Shared Function AllColumns(statements As IEnumerable(Of ProjectModel), main As ProjectModel) As List(Of IColumn)
        ' Sorting on "s IsNot main" puts False first, so the main statement's columns lead; the
        ' stable sort keeps other statements in input order. Unnamed columns are skipped, but
        ' duplicates remain for callers to remove.
        Return (From s In statements
                Order By (s IsNot main)
                From c In s.Statement.ModelColumns()
                Where Not String.IsNullOrEmpty(c.Name())
                Select c).ToList()
    End Function
End Class
