Imports ValmeZo
Imports Sydadex.Sql

''' <summary>
''' Opciones específicas para visualización de tipo gráfico.
''' </summary>
<SDL("GRAPH ETL REPORT OPTIONS")>
Public Class GraphEtlOptions
    Inherits EtlReportVisualizationOptionsBase
    ''' <summary>
    ''' Title is inherited; TreatDimensionAsString is False unless it is set.
    ''' </summary>
    Public Property Dimension As String
    Public Property Indicator As String
    Public Property TreatDimensionAsString As Boolean
End Class
