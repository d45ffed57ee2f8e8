' An ETL report: its name, RenreVo text, visualization mode and options for that mode, which hold
' only a title.
Imports System.Xml.Serialization
Imports Sydadex.Sql

<SDL("ETL REPORT")>
Public Interface IEtlReport

    Property Name As String
    Property RenreVo As String
    Property VisualizationMode As EtlReportVisualizationMode
    Property VisualizationOptions As IEtlReportVisualizationOptions

End Interface

' Optional modifiers depending on the chosen option
Public Interface IEtlReportVisualizationOptions

    Property Title As String

End Interface
