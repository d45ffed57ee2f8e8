' Maps each FilterType to the SQL keyword that introduces it; the no-filter value gives an empty
' string.
Imports Sydadex.Sql

Public Module ExtensionesDeFilterType
    <System.Runtime.CompilerServices.Extension>
    Public Function RenreVo(ft As FilterType) As String
        Dim sql As String
        Select Case ft
            Case FilterType.no : sql = String.Empty
            Case FilterType.preguntar : sql = "WHERE"
            Case FilterType.filter : sql = "FILTER"
            Case FilterType.caso : sql = "CASE"
            ' Any FilterType value without a case here throws NotImplementedException.
            Case Else : Throw New NotImplementedException()
        End Select
        Return sql
    End Function
End Module
