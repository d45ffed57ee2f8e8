Imports Sydadex.Sql

''' <summary>
'''  Devuelve una lista de ciudades españolas con su latitud y longitud    
''' </summary>
<Name("crono$spanish_cities")>
Public Class SpanishCitiesCronoView
    Inherits DataTableCronoView
    Implements MiscCronoView

    Public Const ViewName As String = "crono.spanish_cities"
    Public Const NameColumnName As String = "name"
    Public Const LongitudeColumnName As String = "longitude"
    Public Const LatitudeColumnName As String = "latitude"


    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()
     
    ''' <summary>
    ''' Rows come from the embedded SpanishCities CSV resource and are parsed again on every call.
    ''' With no SQL override, the base view exposes the columns as parsed.
    ''' </summary>
    Public Overrides Function Table() As DataTable
        Return CommonResources.SpanishCities.CsvToDataTable
    End Function
End Class
