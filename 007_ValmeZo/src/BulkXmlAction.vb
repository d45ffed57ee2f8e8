Imports System.IO
Imports ValmeZo.Language
Imports ValmeZo.Language.Literals
Imports Sydadex.Sql
Imports ValmeZoCS

''' <summary>
''' Está hardcodeado por los requerimientos que de momento nos está haciendo un cliente, que va en
''' contra de la filosofía de crono. Pero no sé cómo hacerlo sin duplicar código, y sin embargo me da miedo
''' refactorizarlo
''' No se debe de usar bajo ningún concepto. Ni siquiera para los propósitos para los que está pensado
''' </summary>
<Obsolete("Si fuera necesario en un futuro lo reharíamos. Solo se usa en Sylerex")>
<Category("Importación y exportación")>
<SDL("BULK XML")>
Public Class BulkXmlAction : Inherits EngineAction: Implements HiddenFeature

    Public Property File As FileInfo

    Public Property SchemaFile As FileInfo

    Public Property TargetSchema As String

    Public Property Connection As IDataSource

    Public Property CleanMode As CleanTableMode = CleanTableMode.Drop
    Friend LoadedTables As New List(Of BulkDataTableAction)
    ''' <summary>
    ''' Requires File to exist on disk and TargetSchema to be set. Every table of the inferred
    ''' dataset is loaded in order and kept in LoadedTables.
    ''' </summary>
    Public Overrides Sub Invoke(engine As EngineContext)
    
        If File Is Nothing Then
            Throw New ArgumentNullException(XmlFileNotSpecified)
        End If
        If Not File.ExistsNow Then
            Throw New ArgumentNullException(TheFileDoesNotExistsParameterBetweenParentheses.ToFormatDotNet(File.FullName))
        End If
        If TargetSchema Is Nothing Then
            Throw New ArgumentNullException(TargetSchemaNotSpecified)
        End If

        ' Falls back to the engine's connection when none is set on the action.
        Dim ActualConnection As IDataSource = Connection.IfIsNull(engine.Connection)
        Using ds As DataSet = File.InferDataset(SchemaFile)
            ds.RemoveAllForeignKeyConstraints()
            Logger.WriteLine(DatasetRead)
            ' The schema has to exist before any table is created in it.
            ActualConnection.CreateSchemaIfNotExist(TargetSchema, engine)

            For Each dt As DataTable In ds.Tables
                ' The prefix and name are joined with a space and then trimmed. A Nothing or empty
                ' prefix leaves just the table name. For example, prefix "Imp" and table "Orders"
                ' give "Imp Orders".
                Dim rawName = TablePrefix & " " & dt.TableName
                Dim targetTable As String = "{0}.{1}".ToFormatDotNet(TargetSchema.EncorchetaSiToca, rawName.Trim.EncorchetaSiToca)
                Dim a = New BulkDataTableAction With {.Data = dt, .CleanMode = CleanMode, .TargetTable = targetTable.ToIdentifier, .Connection = Connection}
                engine.Execute(a)
                ' Each executed action is kept, so code in the same assembly can see what was
                ' loaded.
                LoadedTables.Add(a)
            Next
        End Using
    End Sub

    Public Overrides Function ToString() As String
        If File Is Nothing Then
            Return "BULK XML: {0}".ToFormatDotNet(File?.FullName)
        Else
            Return "BULK XML: {0} ({1} Mb.)".ToFormatDotNet(File.FullName, File.Mb)
        End If
    End Function

    Public Property TablePrefix As String
End Class
