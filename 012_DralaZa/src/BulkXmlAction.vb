' Loads one XML file into database tables. The file is read into a DataSet, optionally shaped by
' SchemaFile, and each DataTable is handed to a BulkDataTableAction that the engine runs against
' Connection under TargetSchema. Each executed bulk action is kept in LoadedTables.
Imports ValmeZo
Imports Sydadex.Sql
Imports System.IO

<SDL("BULK XML")>
<Category("Bulk")>
Public Class BulkXmlAction
    Inherits EngineAction

    Public Property File As FileInfo

    ''' <summary>
    ''' Archivo con la información del schema: tablas, columnas, tipos e identation
    ''' </summary>
    Public Property SchemaFile As FileInfo


    Public Property TargetSchema As String
    Public Property Connection As IDataSource

    Public Property CleanMode As CleanTableMode = CleanTableMode.BeforeInsert

    '' Las almacena para poder ser esquematizadas
    Friend LoadedTables As New List(Of BulkDataTableAction)

    Public Property TablePrefix As String

    Public Overrides Sub Invoke(engine As EngineContext)

        ' File, its existence and TargetSchema are all checked before the file is read, and each
        ' failure raises ArgumentNullException.
        If File Is Nothing Then Throw New ArgumentNullException(Language.Literals.XmlFileNotSpecified)
        If Not File.ExistsNow() Then Throw New ArgumentNullException(String.Format(Language.Literals.TheFileDoesNotExistsParameterBetweenParentheses, File.FullName))
        If TargetSchema Is Nothing Then Throw New ArgumentNullException(Language.Literals.TargetSchemaNotSpecified)
        Using dataset = File.InferDataset(Me.SchemaFile)
            Logger.WriteLine(Language.Literals.DatasetRead)

            Connection.CreateSchemaIfNotExist(Me.TargetSchema, engine)

            For Each data As DataTable In dataset.Tables

                ' With prefix "01" and table "Order" the name is "01 Order". A Nothing prefix
                ' concatenates as empty, and Trim then drops the leading space.
                Dim tableName = TablePrefix + " " + data.TableName
                Dim table = $"{TargetSchema.EncorchetaSiToca()}.{(tableName.Trim().EncorchetaSiToca())}"

                Dim bulk As New BulkDataTableAction With {
                .Data = data,
                .CleanMode = Me.CleanMode,
                .TargetTable = table.ToIdentifier(),
                .Connection = Me.Connection
            }
                engine.Execute(bulk)

                ' The action is added only after Execute returns, so a table whose load throws is
                ' not recorded.
                Me.LoadedTables.Add(bulk)

            Next
        End Using
    End Sub


    Public Overrides Function ToString() As String
        If File Is Nothing Then Return $"BULK XML: {File?.FullName}"
        Return $"BULK XML: {File.FullName} ({File.Mb()} Mb.)"
    End Function

End Class
