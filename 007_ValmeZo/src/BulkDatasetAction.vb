' Copies every table of a DataSet into one target schema. The data comes from Data when it is
' already set; otherwise it is read once from the Dataset file location and kept in Data. The
' schema is created if missing. Each DataTable then becomes a BulkDataTableAction, which is run
' through the engine with the shared Connection and CleanMode.
Imports Sydadex.Sql
Imports System.Data
<SDL("BULK DATASET")>
<Category("Bulk")>
Public Class BulkDatasetAction
    Inherits EngineAction

    ''' <summary>[Obligatorio]</summary>
    Public Property Dataset As FileLocation
    Public Property TargetSchema As String
    ''' <summary>Prefijo que se aplicará a cada tabla</summary>
    Public Property TablePrefix As String
    Public Property Connection As IDataSource
    Public Property CleanMode As CleanTableMode = CleanTableMode.Drop
    Public Property Data As DataSet

    Public Overrides Sub Invoke(engine As EngineContext)
        If Data Is Nothing Then
            If Dataset Is Nothing Then
                Throw New ArgumentNullException(Language.Literals.DatasetLocationNotSpecified)
            End If
            Data = Dataset.ReadDataset(engine)
            Logger.WriteLine(Language.Literals.DatasetRead)
        End If

        If TargetSchema Is Nothing Then
            Throw New ArgumentNullException(Language.Literals.TargetSchemaNotSpecified)
        End If

        Connection.CreateSchemaIfNotExist(TargetSchema, engine)

        For Each tabla As DataTable In Data.Tables
            ' Each target name is TablePrefix plus the table name, qualified by TargetSchema. So
            ' with prefix "stg_", a table "Clientes" targets TargetSchema.stg_Clientes before
            ' EncorchetaSiToca and ToIdentifier are applied.
            Dim tablename As String = (TablePrefix.EmptyIfNull & tabla.TableName).EncorchetaSiToca
            Dim op As New BulkDataTableAction With {.Data = tabla, .CleanMode = CleanMode, .TargetTable = $"{TargetSchema.EncorchetaSiToca}.{tablename}".ToIdentifier, .Connection = Connection}
            engine.Execute(op)
        Next

    End Sub
End Class
