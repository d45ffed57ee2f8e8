' Edits PostgreSQL connection settings held as model properties and lets the user pick a database
' from the server. CopiaDataSource copies every setting into a new DataSourcePostgreSql.
' SelectDatabase works on such a copy, so the control's own Database changes only when the panel
' returns a value.
Imports Npgsql
Imports Crono
Imports ValmeZo
Imports Sydadex.Sql

Namespace Controls
    Partial Public Class PostgreSqlDatasourceControl : Inherits DataSourceBaseControl

        <ModelProperty>
        Public Property Host As String
        <ModelProperty>
        Public Property Database As String
        <ModelProperty>
        Public Property Port As Integer
        <ModelProperty>
        Public Property Username As String
        <ModelProperty>
        Public Property Password As String
        <ModelProperty>
        Public Property SslMode As SslMode
        <ModelProperty>
        Public Property IncludeErrorDetail As Boolean

        Public Sub New()
            MyBase.New
            DataSource = New DataSourcePostgreSql
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' Enabled only when the control is editable and a host has been entered, because the
        ''' database list is read from that host.
        ''' </summary>
        Private _SelectDatabaseCommand As New Comando(Sub() SelectDatabase(), Function() Not IsReadOnly AndAlso Host.IsNotNullOrEmpty)

        Public ReadOnly Property SelectDatabaseCommand() As Comando
            Get
                Return _SelectDatabaseCommand
            End Get
        End Property

        Private Sub SelectDatabase()
            Try
                ' Clearing Database affects only the copy, and the control's current Database is
                ' still offered to the panel as the starting choice.
                Dim d As DataSourcePostgreSql = DirectCast(CopiaDataSource(), DataSourcePostgreSql)
                d.Database = Nothing ' El servidor Postgres espera se le pase lo que querramos, porque no vamos a conectarnos con él, sino que simplemente accedemos a los catálogos de metadatos.

                Database = Paneles.PanelSelectDatabase.Show(d, Database)
            Catch ex As Exception
                ' Any failure is shown to the user, and Database keeps its previous value because
                ' the assignment never ran.
                Common.UserInteraction.Box(ex)
            End Try
        End Sub

        Friend Overrides Function CopiaDataSource() As Sql.IDataSource
            Return New DataSourcePostgreSql With {
                    .Host = Host,
                    .Database = Database,
                    .Port = Port,
                    .Username = Username,
                    .Password = Password,
                    .SslMode = SslMode,
                    .IncludeErrorDetail = IncludeErrorDetail
                    }
        End Function
    End Class
End Namespace
