' Serves two reference views, regions and provinces, each parsed from CSV text held in
' CommonResources when Table is called. Both carry a region_code column, so their rows can be
' matched on that value, and regions also carry iso_country. The comment block above each class
' lists that view's columns in the same order as its name constants.
Imports Sydadex.Sql

' <view name="crono.spanish_regions">
' |name|
' |longitude|
' |latitude|
' |iso_country|
' |region_code|
' |shape_id|
' </view>
<Sql.Name("crono$spanish_regions")>
Public Class SpanishRegionsCronoView
Inherits DataTableCronoView
Implements MiscCronoView

Public Const ViewName As String = "crono.spanish_regions"
Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

Public Const NameColumnName As String = "name"
Public Const LongitudeColumnName As String = "longitude"
Public Const LatitudeColumnName As String = "latitude"
Public Const IsoCountryColumnName As String = "iso_country"
Public Const RegionCodeColumnName As String = "region_code"
Public Const ShapeIdColumnName As String = "shape_id"

Public Overrides Function Table() As DataTable
    ' Nothing is cached in this class; the CSV text is parsed again on every call.
    Return CommonResources.SpanishRegions.CsvToDataTable
End Function

End Class

' <view name="crono.spanish_provinces">
' |name|
' |longitude|
' |latitude|
' |region_code|
' |shape_id|
' </view>
<Sql.Name("crono$spanish_provinces")>
Public Class SpanishProvincesCronoView
Inherits DataTableCronoView
Implements MiscCronoView

Public Const ViewName As String = "crono.spanish_provinces"
Public Shared ReadOnly Identifier As Sql.IIdentifier = ViewName.ToIdentifier()

Public Const NameColumnName As String = "name"
Public Const LongitudeColumnName As String = "longitude"
Public Const LatitudeColumnName As String = "latitude"
Public Const RegionCodeColumnName As String = "region_code"
Public Const ShapeIdColumnName As String = "shape_id"

Public Overrides Function Table() As DataTable
    ' Uses the same on-demand parsing as the regions view, reading the provinces text instead.
    Return CommonResources.SpanishProvinces.CsvToDataTable
End Function

End Class
