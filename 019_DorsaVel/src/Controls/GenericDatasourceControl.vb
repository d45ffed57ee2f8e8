' Edits the settings of a generic connection-string data source: a connection string, an SQL
' dialect and a flag for information-schema metadata, each marked as a model property. The
' constructor builds commands that open an ODBC administrator executable or show table and column
' schema tables. The schema commands go through CopiaDataSource, which builds a fresh
' DatasourceGeneric from the current property values on every call. They therefore use the latest
' edits rather than the DataSource object set at construction.
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports Crono
Imports ValmeZo
Imports Sydadex.Sql

Namespace Controls
    Partial Public Class GenericDatasourceControl : Inherits DataSourceBaseControl
        Private _ConnectionString As String

        <ModelProperty>
        Public Property ConnectionString As String
            Get
                Return _ConnectionString
            End Get
            Set(Value As String)
                ' A value without "=" is treated as a DSN, so "Ventas" is stored as "dsn=Ventas",
                ' while "Driver=x;Server=y" is kept unchanged.
                If Value.IsNotNullOrEmpty AndAlso Not Value.Contains("=") Then
                    Value = "dsn=" + Value
                End If

                _ConnectionString = Value
            End Set
        End Property

        Private _Dialect As Sql.SqlDialect

        <ModelProperty>
        Public Property Dialect() As Sql.SqlDialect
            Get
                Return _Dialect
            End Get
            Set(ByVal value As Sql.SqlDialect)
                _Dialect = value
            End Set
        End Property

        Private _UseInformationSchemaMetadata As Boolean

        <ModelProperty>
        Public Property UseInformationSchemaMetadata As Boolean
            Get
                Return _UseInformationSchemaMetadata
            End Get
            Set(Value As Boolean)
                _UseInformationSchemaMetadata = Value
            End Set
        End Property

        ''' <summary>
        ''' True only when the base ShowAdditionalFunctions is on and information-schema metadata is
        ''' off, so turning UseInformationSchemaMetadata on hides the ODBC functions even when
        ''' additional functions are shown.
        ''' </summary>
        Public ReadOnly Property ShowOdbcFunctions As Boolean
            Get
                Return ShowAdditionalFunctions AndAlso Not UseInformationSchemaMetadata
            End Get
        End Property

        Public ReadOnly Property CurrentArchitectureString As String
            Get
                ' TrimStart drops leading "x" characters from the architecture name, so x64
                ' becomes 64 before it goes into the localized message.
                Return String.Format(ValmeZo.Language.Literals.CurrentlyRunningAParameterBitArchitecture,
                                     Device.RunningProcessorArchitecture.ToString.TrimStart("x"))
            End Get
        End Property

        Private _Odbc32File As FileInfo = Files.OdbcAdministrator32

        Public ReadOnly Property Odbc32File As FileInfo
            Get
                Return _Odbc32File
            End Get
        End Property

        Private _Odbc64File As FileInfo = Files.OdbcAdministrator64

        Public ReadOnly Property Odbc64File As FileInfo
            Get
                Return _Odbc64File
            End Get
        End Property

        Public Sub New()
            MyBase.New()
            ' The command gets the FileInfo to launch as its parameter, and its condition allows
            ' it only for a non-null file that exists on disk.
            OpenOdbcAdministratorCommand = New Comando(Sub(f As FileInfo) f.Start,
                                                       Function(f As FileInfo) f IsNot Nothing AndAlso f.Exists)
            _ShowTablesOdbcInformationCommand = New Comando(
                    Sub() ShowTablesOdbcInformation())
            _ShowColumnsOdbcInformationCommand = New Comando(
                    Sub() ShowColumnsOdbcInformation())
            ' This starting data source has no dialect; schema queries take their settings from
            ' CopiaDataSource instead.
            DataSource = New ValmeZo.DatasourceGeneric With {.Dialect = Sydadex.Sql.SqlDialect.None}
            InitializeComponent()
        End Sub

        Private _OpenOdbcAdministratorCommand As Comando

        Public Property OpenOdbcAdministratorCommand As Comando
            Get
                Return _OpenOdbcAdministratorCommand
            End Get
            Set(Value As Comando)
                _OpenOdbcAdministratorCommand = Value
            End Set
        End Property

        Private _ShowTablesOdbcInformationCommand As Comando

        Public ReadOnly Property ShowTablesOdbcInformationCommand As Comando
            Get
                Return _ShowTablesOdbcInformationCommand
            End Get
        End Property

        Private _ShowColumnsOdbcInformationCommand As Comando

        Public ReadOnly Property ShowColumnsOdbcInformationCommand As Comando
            Get
                Return _ShowColumnsOdbcInformationCommand
            End Get
        End Property

        Private Sub ShowTablesOdbcInformation()
            ' The copy carries the current connection string and dialect, so edits apply here
            ' without replacing DataSource.
            Dim d As DataTable = CopiaDataSource().GetAllTablesSchemaDataTable(Nothing)
            Paneles.PanelDataTable.Show(d, False)
        End Sub

        Private Sub ShowColumnsOdbcInformation()
            Dim d As DataTable = CopiaDataSource().GetAllColumnsSchemaDataTable(Nothing)
            Paneles.PanelDataTable.Show(d, False)
        End Sub

        ''' <summary>
        ''' Each call returns a new object, so a caller can change the result without affecting this
        ''' control's properties.
        ''' </summary>
        Friend Overrides Function CopiaDataSource() As Sql.IDataSource
            Return New ValmeZo.DatasourceGeneric With {.ConnectionString = ConnectionString,
                                               .Dialect = Dialect,
                                               .UseInformationSchemaMetadata = UseInformationSchemaMetadata}
        End Function
    End Class
End Namespace
