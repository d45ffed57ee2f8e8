' Executes a file in one of two ways. A job file is deserialized into one engine action and run as
' the only sub-action. Any other file is read as SQL text, split into statements and handed to an
' ExecuteSqlCodeAction.
Imports Sydadex.Sql

<Sql.SDL("EXECUTE FILE")>
<Category("Ejecución")>
Public Class ExecuteFileAction
    Inherits EngineAction
    Implements Sql.HiddenFeature

    Public Property Name() As IO.FileInfo

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        If Me.IsJob Then
            Me.SubActions.Execute(engine)
            Return
        End If
        ' On the non-job path, a missing file fails with FileNotFoundException before any
        ' statement runs.
        If Not Me.Name.Exists Then Throw New IO.FileNotFoundException(Me.Name.ToString)
        Dim Sentences As IEnumerable(Of Sql.IStatement) = Me.Name.ReadAllText.ToStatements
        Call (New ExecuteSqlCodeAction With {.Code = Sentences}).Execute(engine)
    End Sub

    Private Function IsJob() As Boolean
        ' A file counts as a job only when it exists at the moment of the check and has the job
        ' extension. Invoke and CreateActions both call this check.
        Return Me.Name.ExistsNow AndAlso Me.Name.FileExtension = FileExtensions.job
    End Function

    Public Overrides Function ToString() As String
        Return Me.Name.Name
    End Function

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        If Me.IsJob Then
            Yield Me.Name.SydadexDeserialize(Of EngineAction)
        End If
    End Function
End Class
