' Chains a backup of one RDS database to BakLocation with a restore of that backup into
' TargetDatabaseName on the target connection. Invoke checks the required settings and runs the
' sub-actions that CreateActions yields: the backup first and the restore second, both pointing at
' the same BakLocation. When Data is set, Invoke calls ExecuteDataActions instead, and the row
' constructor builds the settings for each row.
Imports ValmeZo
Imports Sydadex.Sql
Imports ValmeZo.Language

<SDL("BACKUP AMAZON RDS DATABASE AND RESTORE TO LOCAL")>
<Category("Sistema")>
Public Class BackupAmazonRdsDatabaseAndRestoreLocalAction
    Inherits EngineAction
    Implements IHasDataProperty
    Implements HiddenFeature

    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism
    ''' <summary>
    ''' Like TargetConnection below, the getter yields Nothing and the setter throws an error that
    ''' points to the name-based property.
    ''' </summary>
    Public Property SourceConnection As IDataSource
        Get
            Return Nothing
        End Get
        Set(value As IDataSource)
            Throw New SydadexException("La propiedad 'SourceConnection' está obsoleta, use 'SourceConnectionName' en su lugar.")
        End Set
    End Property

    Public Property SourceConnectionName As String
    Public Property SourceDatabaseName As String
    Public Property BakLocation As String
    Public Property TargetConnection As IDataSource
        Get
            Return Nothing
        End Get
        Set(value As IDataSource)
            Throw New SydadexException("La propiedad 'TargetConnection' está obsoleta, use 'TargetConnectionName' en su lugar.")
        End Set
    End Property

    Public Property TargetConnectionName As String
    Public Property TargetDatabaseName As String

    Sub New()
    End Sub

    Public Sub New(parent As BackupAmazonRdsDatabaseAndRestoreLocalAction, row As DataRow)
        ' Connection names always come from the parent. Only the location, the database names and
        ' the parallel settings can be overridden per row, by a column of the same name.
        TargetConnectionName = parent.TargetConnectionName
        SourceConnectionName = parent.SourceConnectionName
        BakLocation = row.GetValueIfExistsColumn("BakLocation", parent.BakLocation)
        SourceDatabaseName = row.GetValueIfExistsColumn("SourceDatabaseName", parent.SourceDatabaseName)
        TargetDatabaseName = row.GetValueIfExistsColumn("TargetDatabaseName", parent.TargetDatabaseName)
        ParallelExecution = row.GetValueIfExistsColumn("ParallelExecution", parent.ParallelExecution)
        MaxDegreeOfParallelism = row.GetValueIfExistsColumn("MaxDegreeOfParallelism", parent.MaxDegreeOfParallelism)
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        If Data IsNot Nothing Then Me.ExecuteDataActions(engine) : Exit Sub
        ' SourceConnectionName is not checked here; it is passed to the backup action as it is.
        NotExpectedException.AssertNotNullReference(BakLocation, NameOf(BakLocation))
        NotExpectedException.AssertNotNullReference(SourceDatabaseName, NameOf(SourceDatabaseName))
        NotExpectedException.AssertNotNullReference(TargetDatabaseName, NameOf(TargetDatabaseName))
        NotExpectedException.AssertNotNullReference(TargetConnectionName, NameOf(TargetConnectionName))
        SubActions.Execute(engine)
    End Sub

    Protected Overrides Iterator Function CreateActions() As IEnumerable(Of EngineAction)
        ' When Data is set, only the restore is yielded. The order matters because the restore
        ' reads the file that the backup has just written at BakLocation.
        If Data Is Nothing Then
            Yield New BackupAmazonRdsDatabaseAction With {.BakLocation = BakLocation, .DatabaseName = SourceDatabaseName, .SourceConnectionName = SourceConnectionName}
        End If
        Yield New RestoreDatabaseWithReplaceAction With {.TargetConnectionName = TargetConnectionName, .DatabaseName = TargetDatabaseName, .BakLocation = BakLocation}
    End Function
End Class
