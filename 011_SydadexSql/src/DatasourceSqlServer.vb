' SQL Server data source built from a server, a database and optional credentials, each read from
' the assignment list with Nothing as default. ConnectionString picks the builder overload by
' whether Username is Nothing, and IntegratedSecurity reports the same test.
Imports Crono.Resources
<SDL("SQL SERVER CONNECTION", SerializationModes.InOneLine)> _
Public Class DatasourceSqlServer : Implements IDataSource

    Friend Sub New(ds As AssignmentList, config As Config)
        Me.Server = ds.Item(Of System.String)("Server", config, Nothing)
        Me.DatabaseName = ds.Item(Of System.String)("DatabaseName", config, Nothing)
        Me.Username = ds.Item(Of System.String)("Username", config, Nothing)
        Me.Password = ds.Item(Of System.String)("Password", config, Nothing)
    End Sub

    Public Sub New()

    End Sub

    <NoSerialize> Public Property Dialect As Nullable(Of SqlDialect) Implements IDataSource.Dialect

    Public Property Name As String Implements IDataSource.Name

    Public Property Server As String

    Public Property DatabaseName As String

    ''' <summary>
    ''' Only Nothing counts as no user, so an empty Username still takes the credential path in
    ''' ConnectionString.
    ''' </summary>
    <NoSerialize> Public ReadOnly Property IntegratedSecurity As Boolean
        Get
            Return Me.Username Is Nothing
        End Get
    End Property

    Public Property Username As String

    ''' <summary>
    ''' Marked with SerializeEncryptedAttrribute, the only property in this class with that mark.
    ''' </summary>
    <SerializeEncryptedAttrribute>
    Public Property Password As String

    Public ReadOnly Property ConnectionString As String
        Get
            ' With Username Nothing, only the server and database are passed, so Password is
            ' ignored even if it is set.
            If Me.Username Is Nothing Then
                Return SqlConnectionStringBuilder.GetConnection(Me.Server, Me.DatabaseName)
            Else
                Return SqlConnectionStringBuilder.GetConnection(Me.Server, Me.DatabaseName, Me.Username, Me.Password)
            End If
        End Get
    End Property


    Public Overrides Function ToString() As String
        Return Me.CronoSerialize
    End Function

End Class
