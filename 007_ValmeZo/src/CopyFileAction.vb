''' <summary>
''' Copies one file from SourceLocation to TargetLocation or, when Data holds a query, hands the
''' work to ExecuteDataActions instead of copying directly. The DataRow constructor builds a per-row
''' copy of the action: each of the four settings is read from the row's column of the same name
''' when that column exists, and otherwise taken from the parent action. A direct copy resolves both
''' locations against the engine, copies the file, then reports the target's Localizator through
''' engine.WriteText.
''' </summary>
<Sydadex.Sql.SDL("COPY FILE")>
<Sydadex.Sql.CategoryAttribute("Utilidades")>
Public Class CopyFileAction
    Inherits EngineAction
    Implements IHasDataProperty

    Public Property SourceLocation As String
    Public Property TargetLocation As String
    Public Property Data As Sydadex.Sql.IQueryStatement Implements IHasDataProperty.Data

    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism

    Public Sub New()
        'por serialización
    End Sub

    Public Sub New(ByVal parent As CopyFileAction, ByVal row As DataRow)
        Me.SourceLocation = row.GetValueIfExistsColumn("SourceLocation", parent.SourceLocation)
        Me.TargetLocation = row.GetValueIfExistsColumn("TargetLocation", parent.TargetLocation)
        Me.ParallelExecution = row.GetValueIfExistsColumn("ParallelExecution", parent.ParallelExecution)
        Me.MaxDegreeOfParallelism = row.GetValueIfExistsColumn("MaxDegreeOfParallelism", parent.MaxDegreeOfParallelism)
    End Sub

    Public Overrides Sub Invoke(ByVal engine As EngineContext)
        If Me.Data IsNot Nothing Then
            Me.ExecuteDataActions(engine)
        Else
            ' A missing location raises NullReferenceException carrying the property name, before
            ' either location is resolved or anything is copied.
            If Me.SourceLocation Is Nothing Then Throw New NullReferenceException("SourceLocation")
            If Me.TargetLocation Is Nothing Then Throw New NullReferenceException("TargetLocation")

            Dim sourceFile = Me.SourceLocation.ToFileLocation(engine)
            Dim targetFile = Me.TargetLocation.ToFileLocation(engine)

            sourceFile.CopyToFile(targetFile)

            engine.WriteText(String.Format(Language.Literals.FileCopiedColonParameter, targetFile.Localizator))
        End If
    End Sub


End Class
