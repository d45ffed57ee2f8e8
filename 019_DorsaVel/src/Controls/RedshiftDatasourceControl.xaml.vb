Imports Npgsql
Imports Amazon
Imports Crono
Imports ValmeZo
Imports Sydadex.Sql

Namespace Controls
    Partial Public Class RedshiftDatasourceControl : Inherits DataSourceBaseControl

        <ModelProperty>
        Public Property Host As String
        <ModelProperty>
        Public Property Database As String
        <ModelProperty>
        Public Property Port As Integer
        <ModelProperty>
        Public Property CredentialsName As String
        <ModelProperty>
        Public Property SslMode As SslMode
        <ModelProperty>
        Public Property IamRole As String
        <ModelProperty>
        Public Property StagingFileStoreName As String
        <ModelProperty>
        Public Property IncludeErrorDetail As Boolean

        Public Sub New()
            MyBase.New
            DataSource = New DataSourceRedshift
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' The command can run only when the control is editable and a host is given.
        ''' </summary>
        Private _SelectDatabaseCommand As New Comando(Sub() SelectDatabase(), Function() Not IsReadOnly AndAlso Host.IsNotNullOrEmpty)

        Public ReadOnly Property SelectDatabaseCommand As Comando
            Get
                Return _SelectDatabaseCommand
            End Get
        End Property

        Private Sub SelectDatabase()
            Try
                ' CopiaDataSource throws when the credentials name does not resolve. The catch
                ' below reports this to the user.
                Dim d As DataSourceRedshift = DirectCast(CopiaDataSource(), DataSourceRedshift)
                d.Database = "dev" ' El servidor Redshift espera se le pase la base de datos dev, porque no vamos a conectarnos con ella, sino que simplemente accedemos a los catálogos de metadatos.

                Database = Paneles.PanelSelectDatabase.Show(d, Database)
            Catch ex As Exception
                Common.UserInteraction.Box(ex)
            End Try
        End Sub

        Friend Overrides Function CopiaDataSource() As Sql.IDataSource
            ' Interceptamos el nombre de las credenciales para resolverlo, porque el servidor Redshift que está gestionando las descargas de tablas masivas hacia S3 no tiene acceso a la base de datos CronoDBO. Por lo tanto, resolvemos el nombre de las credenciales
            ' debajo de la mesa, en este punto del código para no cambiar la arquitectura y que los programadores no se vuelvan locos por estar resolviendo el nombre de las credenciales en todas partes.
            Dim c As IVendorCredentials = Credentials.EmptyIfNull.FirstOrDefault(Function(cr) cr.Name.EsEquivalente(CredentialsName))

            If c Is Nothing Then
                ' This exception leaves CopiaDataSource. Every caller must expect it whenever
                ' CredentialsName matches nothing.
                Throw New KeyNotFoundException(String.Format(ValmeZo.Language.Literals.CredentialsNotFoundParameterBetweenQuotes, CredentialsName))
            End If

            Dim d As New DataSourceRedshift With
                {
                    .Host = Host,
                    .Database = Database,
                    .Port = Port,
                    .CredentialsName = CredentialsName,
                    .SslMode = SslMode,
                    .IamRole = IamRole,
                    .StagingFileStoreName = StagingFileStoreName,
                    .IncludeErrorDetail = IncludeErrorDetail
                }

            ' This is always true here, because a missing match has already thrown above.
            If c IsNot Nothing Then
                d.SetCredentials(c)
                ' The copy carries the resolved credentials instead of the name, so nothing
                ' downstream needs to look the name up again.
                d.CredentialsName = Nothing
            End If

            Return d
        End Function

        Public Overrides Function CheckProperties() As Boolean
            ' Only the IAM role is checked here. An invalid role shows a message and blocks the
            ' save by returning False.
            If Not DataSourceRedshift.IsValidIamRole(IamRole) Then
                UserInteraction.Box(ValmeZo.Language.Literals.TheIamRoleIsInvalid)
                Return False
            End If

            Return True
        End Function

    End Class
End Namespace
