Imports Amazon.EC2
Imports Amazon.EC2.Model
Imports ValmeZo
Imports Sydadex.Sql
Imports Sydadex.Sql.CompilerServices

''' <summary>
''' CronoView que obtiene todas las regiones disponibles de AWS, junto con su nombre de región y endpoint correspondiente.
''' </summary>
''' <remarks>El nombre completo de esta CronoView es "aws.regions".</remarks>
<Name("Aws$regions")>
Public Class RegionsCronoView
    Inherits AwsCronoView(Of Amazon.EC2.Model.Region)
    Implements CloudCronoView

    ''' <summary>
    ''' Nombre de esta CronoView
    ''' </summary>
    ''' <remarks>Nombre de esta CronoView</remarks>
    Public Const ViewName As String = "aws.regions"

    ''' <summary>
    ''' Identifier de esta CronoView.
    ''' </summary>
    Public Shared Shadows ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    ''' <summary>
    ''' Envía las consultas necesarias y añade las filas a la CronoView.
    ''' </summary>
    Public Overrides Sub FillRows(context As TranspileContext)
        ' One row per region returned by the EC2 region listing, with no extra columns added.
        AddRows(Client.EC2.DescribeRegions)
    End Sub

    ''' <summary>
    ''' Identificadores de columna.
    ''' </summary>
    Public Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            ' Only the region name and its endpoint are exposed as columns.
            Return {"RegionName",
                    "Endpoint"}
        End Get
    End Property

End Class
