''' <summary>
''' Reads a CSV file into a DataTable and bulk-writes it through the engine's current connection;
''' ToString labels the step BULK followed by the file's base name.
''' </summary>
Public Class BulkCsvAction
    Inherits EngineAction

    Private ReadOnly _File As FileLocation

    Sub New(file As FileLocation)
        Me._File = file
    End Sub

    Public Overrides Sub Invoke(engine As EngineContext)
        Dim dt = _File.CsvToDataTable
        engine.Connection.BulkDataTable(dt)
    End Sub

    Public Overrides Function ToString() As String
        Return $"BULK {_File.NameWithoutExtension}".NoTranslate
    End Function
End Class
