' Reads and parses one script or job file, keeping its relative path, statements, model records
' and any workflow. Parse never throws: any failure, including a workflow problem found after
' parsing, yields a ParsedFile with Statements set to Nothing, an empty Models list and the error
' text in Problem.
Imports Sydadex.Sql

Public NotInheritable Class ParsedFile
    Public ReadOnly Property File As IO.FileInfo
    Public ReadOnly Property Path As String
    Public ReadOnly Property Statements As List(Of IStatement)
    Public ReadOnly Property Models As List(Of ProjectModel)
    Public ReadOnly Property Problem As String
    Public ReadOnly Property Workflow As WorkflowFile

    ''' <summary>
    ''' Private, so instances come only from Parse.
    ''' </summary>
    Private Sub New([file] As IO.FileInfo, path As String, statements As List(Of IStatement), models As List(Of ProjectModel),
                    problem As String, workflow As WorkflowFile)
        Me.File = [file]
        Me.Path = path
        Me.Statements = statements
        Me.Models = models
        Me.Problem = problem
        Me.Workflow = workflow
    End Sub

    Public Shared Function Parse([file] As IO.FileInfo, path As String) As ParsedFile
        Dim workflow As WorkflowFile = Nothing

        Try
            Dim content As String = IO.File.ReadAllText([file].FullName)
            Dim statements As List(Of IStatement) = content.RemoveYamlHeader.ToStatements([file].ToFileLocation).ToList
            If [file].Is(FileExtensions.job) Then
                workflow = WorkflowFile.FromStatements([file], path, content.YamlHeader, statements)
            End If

            ' Throwing here sends the problem through the same Catch, so such a file is treated
            ' like one that failed to parse.
            Dim problem As String = WorkflowsCronoView.Problem(statements.OfType(Of Workflow))
            If problem IsNot Nothing Then
                Throw New IO.InvalidDataException(problem)
            End If

            Return New ParsedFile([file], path, statements, ModelStatementsCronoView.Models(path, statements), Nothing, workflow)
        Catch ex As Exception
            ' workflow keeps whatever was built before the failure, so a job file can carry both a
            ' workflow and a problem.
            Return New ParsedFile([file], path, Nothing, New List(Of ProjectModel), ex.MessageWithCode, workflow)
        End Try
    End Function
End Class
