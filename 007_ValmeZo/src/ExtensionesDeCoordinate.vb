' Returns the first coordinate whose name EsEquivalente the value, or Nothing when none does.
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Public Module ExtensionesDeCoordinate
    <Extension> Public Function FindCoordinateFor(coordinates As IEnumerable(Of Coordinate), value As String) As Coordinate
        Return coordinates.FirstOrDefault(Function(c) c.Name.EsEquivalente(value))
    End Function
End Module
