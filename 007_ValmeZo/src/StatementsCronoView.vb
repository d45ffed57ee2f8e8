' Lists every statement of every successfully parsed file, one row per statement with its path,
' line, type, model and load type, in file order and then statement order within each file.
Imports Sydadex.Sql

<Name("Crono$statements")>
Public Class StatementsCronoView : Inherits ProjectCodeCronoView : Implements StableCronoView
    Public Const ViewName As String = "crono.statements"
    Public Const PathColumnName As String = "path"
    Public Const LineColumnName As String = "line"
    Public Const StatementTypeColumnName As String = "statement_type"
    Public Const ModelColumnName As String = "model"
    Public Const LoadTypeColumnName As String = "load_type"

    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Public Overrides ReadOnly Property EmptyTable As DataTable
        Get
            Dim result As New DataTable
            result.AddColumn(Of String)(PathColumnName)
            result.AddColumn(Of Int32?)(LineColumnName)
            result.AddColumn(Of String)(StatementTypeColumnName)
            result.AddColumn(Of String)(ModelColumnName)
            result.AddColumn(Of String)(LoadTypeColumnName)

            Return result
        End Get
    End Property

    Public Overrides Function Table(project As ProjectParseResult) As DataTable
        Dim result As DataTable = EmptyTable

        ' Files whose parse failed have Statements set to Nothing and add no rows.
        For Each file As ParsedFile In project.Files.Where(Function(f) f.Statements IsNot Nothing)
            Dim path As String = file.Path
            ' Rows are buffered per file, so each file is added completely or not at all.
            Dim rows As New List(Of Object())

            Try
                For Each statement As IStatement In file.Statements
                    Dim line As Int32? = statement.StatmentTextPosition?.LineNumber
                    ' A missing line, model name or load type becomes DBNull, and the values
                    ' follow the column order of EmptyTable.
                    rows.Add({path, If(line.HasValue, CObj(line.Value), DBNull.Value), statement.StatementTypeDescription, If(CObj(statement.Model?.FullName), DBNull.Value), If(CObj(statement.LoadType), DBNull.Value)})
                Next
            Catch ex As Exception
                ' If reading any statement of a file throws, the rows gathered for that file are
                ' discarded and the next file is processed.
                Continue For
            End Try

            For Each row In rows
                result.Rows.Add(row)
            Next
        Next

        Return result
    End Function
End Class
