''' <summary>
''' Holds an EXPORT EXCEL instruction whose tables come from a JSON dataset. RenreVoCode writes the
''' header line, then each table's Excel rendering, joined line by line with commas.
''' </summary>
Public Class ExportExcelStatement
    Inherits ExportStatement

    Public ReadOnly Property File As String

    Private ReadOnly Dataset As JsonDataSet

    Public ReadOnly Property Tables As List(Of IJsonDataItem)
        Get
            ' Builds a new list on every read, so adding to the returned list does not change the
            ' dataset.
            Return Me.Dataset.Items.Cast(Of IJsonDataItem)().ToList
        End Get
    End Property

    Friend Sub New(file As StringValue, dataset As JsonDataSet)
        MyBase.New(InstructionType.Csv)
        Me._File = file.Text
        Me.Dataset = dataset
    End Sub

    Friend Overrides Function RenreVoCode(Config As Config) As SqlString
        Dim res As New System.Text.StringBuilder
        res.AppendLine($"EXPORT EXCEL {(File.EntrecomillaSimple)}")
        ' Each item must really be a JsonDataItem; any other IJsonDataItem implementation makes
        ' this cast throw.
        Dim tables = (From t In Me.Tables Select CType(t, JsonDataItem)).Select(Function(t) t.RenreVoCodeforExcelStm(Config))
        res.AppendLine(tables.JoinCommaLines)
        Return res.ToString
    End Function

End Class 'ExportExcel
