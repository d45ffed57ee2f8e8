' Configures a SQL Server backup job for one server and fans it out into one BackupDatabaseAction
' per database whose name matches DatabasePattern. Invoke logs the target folder, server, pattern,
' matched databases and rotation scheme, then executes each per-database action. Those actions
' read Connection, ZipFiles, Rotation and ActualOutputDirectory back from this object. The output
' folder is OutDirectory when set, otherwise a machine-then-instance subfolder of the engine's bak
' directory.
Imports ValmeZo
Imports Sydadex.Sql

<SDL("BACKUP")>
<Category("Sql Server")>
Public Class BackupAction
    Inherits EngineAction
    Public Property Connection As SQL.IDataSource

    Public Property DatabasePattern As String = "*"
    Public Property ZipFiles As Boolean = True

    Public Property Rotation As RotationDefinition

    Public Function ActualOutputDirectory(engine As EngineContext) As IO.DirectoryInfo
        If OutDirectory Is Nothing Then
            ' Only the text before the first '#' names the folder, so an instance name of SRV#2
            ' gives SRV; a name without '#' is used whole.
            Dim firstinstancename As String = Connection.InstanceName.Split("#").First
            Return engine.BakDirectory.CombineDirectory(Connection.MachineName).CombineDirectory(firstinstancename)
        Else
            Return OutDirectory
        End If
    End Function

    Default Public ReadOnly Property ActualConnection(engine As EngineContext) As IDataSource
        Get
            ' A Connection set on this action takes precedence over the engine-wide one;
            ' Me(engine) in Invoke reads this default property.
            If Connection IsNot Nothing Then Return Connection
            Return engine.Connection
        End Get
    End Property

    Public Overrides Sub Invoke(engine As EngineContext)
        If ActualOutputDirectory(engine) Is Nothing Then Throw New QueryException(Language.Literals.BakDirectoryNotSpecified)
        Logger.WriteLine(Language.Literals.BackupStartsAtColon & " " & ActualOutputDirectory(engine).FullName)
        Logger.WriteLine(Language.Literals.ServerNameColon & " " & Me(engine).ServerName)
        Logger.WriteLine(Language.Literals.DataBasePatternBetweenParenthesesColon & " " & DatabasePattern)
        Logger.WriteLine(Language.Literals.DatabaseColon & " " & String.Join(", ", Databases))
        Logger.WriteLine(Language.Literals.RotationSchemeColon & " " & Rotation?.SydadexSerialize.EnUnaLinea)
        For Each a As BackupDatabaseAction In SubActions()
            a.Execute(engine)
        Next
    End Sub

    Friend Function Databases() As IEnumerable(Of String)
        Return Connection.Databases.Where(Function(db) db.MatchWildCards(DatabasePattern))
    End Function

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        Return Databases.Select(Function(db) New BackupDatabaseAction(Me, db)).ToList
    End Function

    <NoSerialize>
    Public Property OutDirectory As IO.DirectoryInfo

    Public Overrides Function ToString() As String
        Try
            ' Any failure, such as Connection being Nothing, falls back to the base text.
            Return String.Format(Language.Literals.ServerBackupParameterBetweenParentheses, Me.Connection.ServerName)
        Catch ex As Exception
            Return MyBase.ToString()
        End Try
    End Function
End Class
