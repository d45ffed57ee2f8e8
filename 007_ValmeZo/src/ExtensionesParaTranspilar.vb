' Small helpers over a transpile context and a data source: whether a tuple is being transpiled,
' the engine's logger, and whether the source reports its DDL columns as extracted.
Imports System.Runtime.CompilerServices
Imports ValmeZo.Language
Imports Sydadex.Sql

Partial Public Module ExtensionesParaTranspilar

    <Extension>
    Public Function IsTranspiling(tp As TranspileContext) As Boolean
        Return tp.CurrentTuple IsNot Nothing
    End Function

    <Extension>
    Public Function Logger(sc As TranspileContext) As Logger
        Return sc.EngineContext?.Logger
    End Function

    <Extension>
    Public Function AreDdlColumnsExtracted(dc As IDataSource) As Boolean
        ' JSON data sources give False; any other non-null source must implement
        ' IDdlColumnExtractor, or CType throws.
        Return dc IsNot Nothing AndAlso Not (TypeOf (dc) Is IJsonDataSource) AndAlso CType(dc, IDdlColumnExtractor).AreDdlColumnsExtracted
    End Function


End Module
