Imports ValmeZo

''' <summary>
''' Representa un reporte ETL con su visualización y configuración.
''' </summary>
Public Class EtlReport : Implements IEtlReport

    ''' <summary>
    ''' Nombre del reporte.
    ''' </summary>
    Public Property Name As String Implements IEtlReport.Name

    ''' <summary>
    ''' Instrucciones SQL del reporte.
    ''' </summary>
    Public Property RenreVo As String Implements IEtlReport.RenreVo

    ''' <summary>
    ''' Modo de visualización del reporte.
    ''' </summary>
    Public Property VisualizationMode As EtlReportVisualizationMode Implements IEtlReport.VisualizationMode

    ''' <summary>
    ''' Opciones de visualización específicas.
    ''' </summary>
    Public Property VisualizationOptions As IEtlReportVisualizationOptions Implements IEtlReport.VisualizationOptions

End Class
