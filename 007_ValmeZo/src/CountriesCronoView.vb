' Serves a fixed country reference list as a SQL view whose rows are parsed from the CSV text in
' CommonResources.Countries, while the constants give callers the column names to read.
Imports Sydadex.Sql

<Sql.Name("crono$countries")>
Public Class CountriesCronoView
Inherits DataTableCronoView
Implements MiscCronoView


Public Const ViewName As String = "crono.countries"
Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

Public Const IsoColumnName As String = "iso"
Public Const Iso3ColumnName As String = "iso3"
Public Const IsoNumberColumnName As String = "iso_number"
Public Const NameColumnName As String = "name"
Public Const SpanishNameColumnName As String = "spanish_name"
Public Const ContinentColumnName As String = "continent"
Public Const PopulationColumnName As String = "population"
Public Const LongitudeColumnName As String = "longitude"
Public Const LatitudeColumnName As String = "latitude"
Public Const ShapeIdColumnName As String = "shape_id"

Public Overrides Function Table() As DataTable
    ' Parsing happens on each call; nothing is cached in this class.
    Return CommonResources.Countries.CsvToDataTable
End Function

End Class
