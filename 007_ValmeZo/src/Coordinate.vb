''' <summary>
''' Builds a named map coordinate from a DataRow, copying Latitude, Longitude and MapId only when
''' their columns are non-null and otherwise leaving them Nothing.
''' </summary>
Public Class Coordinate
    Public Property Name As String
    Public Property Latitude As Double?
    Public Property Longitude As Double?
    Public Property MapId As String

    Public Sub New(row As DataRow)
        Name = row("Name").ToString
        If Not row.IsNull("Latitude") Then Latitude = row("Latitude")
        If Not row.IsNull("Longitude") Then Longitude = row("Longitude")
        If Not row.IsNull("MapId") Then MapId = row("MapId")
    End Sub
End Class
