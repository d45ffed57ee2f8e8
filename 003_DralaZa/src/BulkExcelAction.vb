' Loads tables of an Excel workbook into SQL Server tables under TargetSchema. BulkExcelAction
' reads the workbook through an ODBC connection, makes sure the schema exists and runs one
' BulkExcelTableAction for each entry in Tables. Each of those builds a BulkOdbcAction from the
' parent, so CleanMode, CreateIfNotExists, CommandTimeout, SkipEmptyTables and Parameters are
' shared by all tables.
Imports Sydadex.Sql
Imports ValmeZo
Imports ValmeZo.Language
Imports DralaZa.Literals

''' <summary>
''' Carga datos de Excell en SQL Server
''' </summary>
<SDL("BULK EXCEL")>
<Category("Importación y exportación")>
Public Class BulkExcelAction
    Inherits EngineAction
    Implements IBulkAction
    Implements HiddenFeature

    Public Property Driver As String = "{Microsoft Excel Driver (*.xls, *.xlsx, *.xlsm, *.xlsb)}"
    Public Property ExcelFile As IO.FileInfo


    ''' <summary>
    ''' Origen de la carga
    ''' </summary>
    Public ReadOnly Property SourceConnection As IDataSource Implements IBulkAction.SourceConnection
        Get
            ' A new connection is built from ExcelFile and Driver each time this is read, so
            ' Driver must name an installed ODBC driver that accepts the file's type.
            Return ExtensionesDeFileInfo.ExcelOdbcConnection(ExcelFile, Driver)
        End Get
    End Property

    Public Property CleanMode As CleanTableMode = 0 Implements IBulkAction.CleanMode

    Public Property CreateIfNotExists As Boolean = True Implements IBulkAction.CreateIfNotExists

    ''' <summary>
    ''' Esquema destino de las tablas creadas
    ''' </summary>
    Public Property TargetSchema As String = "excel"


    Public Property CommandTimeout As Integer = 30 Implements IBulkAction.CommandTimeout

    Public Property Tables As IEnumerable(Of ExcelTable)

    Public Property SkipEmptyTables As Boolean = False Implements IBulkAction.SkipEmptyTables

    ''' <summary>
    ''' Parámetros con los que cargar los datos de Excel
    ''' </summary>
    Public Property Parameters As IEnumerable(Of IQueryStatement) Implements IBulkAction.Parameters

    Public Overrides Sub Invoke(engine As EngineContext)
        ' Both checks run before the schema is created, so a missing file or an unset Tables
        ' leaves the database untouched.
        If Not ExcelFile.Exists Then Throw New IO.FileNotFoundException(TheSourceExcelFileNotExists)
        If Tables Is Nothing Then Throw New SydadexException(TablesBetweenQuotesPropertyMustBeDefined)
        engine.Connection.CreateSchemaIfNotExist(TargetSchema, engine)
        ' Tables run one after another in list order, and an exception from one table stops the
        ' rest.
        For Each action As EngineAction In SubActions()
            engine.Execute(action)
        Next
    End Sub

    Protected Overrides Function CreateActions() As IEnumerable(Of EngineAction)
        ' ToList builds the child actions once, and each child keeps a reference to this action
        ' for its settings.
        Return Tables.Select(Function(t) New BulkExcelTableAction(Me, t)).ToList
    End Function


    Public Overloads Overrides Function ToString() As String
        Return "BULK EXCEL " & ExcelFile.FullName
    End Function
End Class

Public Class BulkExcelTableAction
    Inherits EngineAction
    ''' <summary>
    ''' Set once by the constructor; the child reads all the shared settings through this parent.
    ''' </summary>
    Private _BulkExcel As BulkExcelAction
    Private _ExcelTable As ExcelTable
    Private _Parameters As IEnumerable(Of ISydadexConsulta)
    Public ReadOnly Property BulkExcel As BulkExcelAction
        Get
            Return _BulkExcel
        End Get
    End Property
    Public ReadOnly Property ExcelTable As ExcelTable
        Get
            Return _ExcelTable
        End Get
    End Property

    Public Sub New(parent As BulkExcelAction, tableName As ExcelTable)
        _BulkExcel = parent
        _ExcelTable = tableName
    End Sub

    Public Property Parameters As IEnumerable(Of ISydadexConsulta)
        Get
            Return _Parameters
        End Get
        Set(value As IEnumerable(Of ISydadexConsulta))
            _Parameters = value
        End Set
    End Property

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim sourceName = ExcelTable.Name
        ' The source and target names can differ. The source is the table's name in the workbook,
        ' while the target is ActualTargetTableName, passed through Encorcheta and prefixed with
        ' TargetSchema and a dot.
        Dim targetName = ExcelTable.ActualTargetTableName
        Logger.WriteLine(String.Format(ReadyToExtractAndLoadTableDataParameter, sourceName))
        Dim targetTable = $"{BulkExcel.TargetSchema}.{targetName.Encorcheta}"
        Dim sourceTable = sourceName.EncorchetaSiToca
        Dim bulkOdbc As New BulkOdbcAction(BulkExcel, sourceTable, targetTable)
        engine.Execute(bulkOdbc)
    End Sub

    Public Overloads Overrides Function ToString() As String
        Return "BULK " & ExcelTable.Name
    End Function

End Class
