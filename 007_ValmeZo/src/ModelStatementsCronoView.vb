' Lists the statements in the project's code that define a model, as a table with one row per
' statement. Models turns each parsed file's statements into ProjectModel records, and
' ProjectParseResult sorts them with Sorted. Table then narrows that sorted list with Filtered,
' using the Filter property, before ToTable copies it into the EmptyTable layout.
Imports Sydadex.Sql

<Name("Crono$model_statements")>
Public Class ModelStatementsCronoView : Inherits ProjectCodeCronoView : Implements StableCronoView
    Public Const ViewName As String = "crono.model_statements"
    Public Const ModelColumnName As String = "model"
    Public Const LoadTypeColumnName As String = "load_type"
    Public Const StatementTypeColumnName As String = "statement_type"
    Public Const PathColumnName As String = "path"
    Public Const LineColumnName As String = "line"
    Public Const ColumnsCountColumnName As String = "columns_count"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    <Index(0)> Public Property Filter As String

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim result As New DataTable
            result.AddColumn(Of String)(ModelColumnName)
            result.AddColumn(Of String)(LoadTypeColumnName)
            result.AddColumn(Of String)(StatementTypeColumnName)
            result.AddColumn(Of String)(PathColumnName)
            result.AddColumn(Of Int32?)(LineColumnName)
            result.AddColumn(Of Int32)(ColumnsCountColumnName)

            Return result
        End Get
    End Property

    ''' <summary>
    ''' Reads project.ModelStatements, which is already sorted by name, path and line, so the
    ''' filtered rows keep that order.
    ''' </summary>
    Public Overrides Function Table(project As ProjectParseResult) As DataTable
        Return ToTable(Filtered(project.ModelStatements, Filter))
    End Function

    ''' <summary>
    ''' Statements whose Model is Nothing are dropped, and each kept one records filePath, the
    ''' model's full name and the statement's details. ProcedureName is filled only for
    ''' ICreateProcedure statements, and Line stays Nothing when the statement has no text position.
    ''' </summary>
    Public Shared Function Models(filePath As String, statements As IEnumerable(Of IStatement)) As List(Of ProjectModel)
        Return statements.Select(Function(statement) New With {statement, .model = statement.Model}).
                         Where(Function(tupla) tupla.model IsNot Nothing).
                         Select(Function(tupla)
                                    Dim result As New ProjectModel
                                    result.Path = filePath
                                    result.Statement = tupla.statement
                                    result.Name = tupla.model.FullName

                                    result.LoadType = tupla.statement.LoadType
                                    result.StatementType = tupla.statement.StatementTypeDescription
                                    result.ProcedureName = If(TypeOf tupla.statement Is ICreateProcedure, tupla.statement.MainIdentifier?.FullName, Nothing)
                                    result.Line = tupla.statement.StatmentTextPosition?.LineNumber
                                    result.ColumnsCount = tupla.statement.ModelColumns.Count()

                                    Return result
                                End Function).ToList
    End Function

    ''' <summary>
    ''' Keeps the models whose Name matches the patterns built from the filter text; the matching
    ''' runs only when the result is enumerated.
    ''' </summary>
    Public Shared Function Filtered(models As IEnumerable(Of ProjectModel), filter As String) As IEnumerable(Of ProjectModel)
        Dim patterns As New FilterPatterns(filter)

        Return models.Where(Function(m) patterns.Matches(m.Name))
    End Function

    ''' <summary>
    ''' Orders by name, then by path, both ordinal and ignoring case, then by line; models without a
    ''' line sort before those with one, because Nullable comparison treats Nothing as the smallest
    ''' value.
    ''' </summary>
    Public Shared Function Sorted(models As IEnumerable(Of ProjectModel)) As List(Of ProjectModel)
        Dim comparer As StringComparer = StringComparer.OrdinalIgnoreCase

        Return models.OrderBy(Function(m) m.Name, comparer).
                       ThenBy(Function(m) m.Path, comparer).
                       ThenBy(Function(m) m.Line).ToList
    End Function

    Public Shared Function ToTable(models As IEnumerable(Of ProjectModel)) As DataTable
        ' A throwaway instance supplies the column layout, so the values added below must keep the
        ' same order as the columns in EmptyTable.
        Dim table As DataTable = (New ModelStatementsCronoView).EmptyTable

        For Each m As ProjectModel In models
            ' A missing line is stored as DBNull so the nullable line column stays empty instead
            ' of holding a number.
            table.Rows.Add(m.Name, m.LoadType, m.StatementType, m.Path,
                           If(m.Line.HasValue, CObj(m.Line.Value), DBNull.Value),
                           m.ColumnsCount)
        Next

        Return table
    End Function
End Class
