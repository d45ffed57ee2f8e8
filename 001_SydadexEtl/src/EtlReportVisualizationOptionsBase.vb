' EtlReportVisualizationOptionsBase.vb
Imports ValmeZo

''' <summary>
''' Clase base para las opciones de visualización de reportes ETL.
''' Las clases derivadas deben implementar las opciones específicas excepto el título.
''' </summary>
Public Class EtlReportVisualizationOptionsBase : Implements IEtlReportVisualizationOptions
    ''' <summary>
    ''' Título que se mostrará en la visualización generada.
    ''' </summary>
    Public Property Title As String Implements IEtlReportVisualizationOptions.Title
End Class
