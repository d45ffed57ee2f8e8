' Loads JSON from a location into a table of the target database. Invoke requires TableName and
' uses TargetConnection, or the engine's connection when that is not set. It builds the rows
' through Table and renames them to the identifier made from TableName. It then bulk-writes them.
' Fetching, paging, headers and parallel requests are left to JsonCronoView, which receives a copy
' of this action's settings.
Imports Sydadex.Sql
Imports System.Data

 
<category("Importación y exportación")>
<SDL("BULK JSON")>
Public Class BulkJsonAction
    Inherits EngineAction
    Implements IHasDataProperty, HiddenFeature
    
    
    Public Property TableName As String
    Public Property TargetConnection As IDataSource
    Public Property Location As String
    Public Property HttpHeader As String
    Public Property QueryString As String
    Public Property PaginationParameter As String
    Public Property PaginationStep As Integer = 1
    Public Property Path As String
    Public Property Columns As String
    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism

    Public Overrides Sub Invoke(engine As EngineContext)
        ' The check runs before any data is fetched, so a missing name fails without network work.
        If Me.TableName Is Nothing Then Throw New NullReferenceException(NameOf(TableName))
        Dim newIdentifier = Me.TableName.ToIdentifier()
        Dim target As IDataSource = If(Me.TargetConnection, engine.Connection)
        Dim ctx As New TranspileContext With {.EngineContext = engine}
        Dim dt1 As DataTable = Table(ctx)
        ' The DataTable's name decides which table BulkDataTable writes into, so it must be
        ' renamed first.
        dt1.RenameTable(newIdentifier)
        target.BulkDataTable(dt1)                  
    End Sub

    Public Function Table(context As TranspileContext) As DataTable
        ' A new view is built on each call from the current property values, so changes between
        ' calls take effect.
        Dim RestView As New JsonCronoView With {
                .Location = Me.Location,
                .HttpHeader = Me.HttpHeader,
                .QueryString = Me.QueryString,
                .Path = Me.Path,
                .Columns = Me.Columns,
                .PaginationParameter =  Me.PaginationParameter,
                .PaginationStep = Me.PaginationStep,
                .Data = Me.Data,
                .ParallelExecution = Me.ParallelExecution,
                .MaxDegreeOfParallelism = Me.MaxDegreeOfParallelism
        } 
        Return RestView.Table(context)
    End Function

    Public Overrides ReadOnly Property ShortDescription As String
        Get
            Return $"BULK {TableName}".NoTranslate
        End Get
    End Property
    
End Class
