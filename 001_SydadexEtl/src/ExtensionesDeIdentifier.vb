' Compares an identifier's full name with a string, and a null identifier never matches.
Imports Sydadex.Sql
Public Module ExtensionesDeIdentifier
    <Runtime.CompilerServices.Extension>
    Public Function EsIgualA(i As IIdentifier, nombre As String) As Boolean
        Return (i IsNot Nothing AndAlso i.FullName.EsIgualA(nombre))
    End Function
End Module
