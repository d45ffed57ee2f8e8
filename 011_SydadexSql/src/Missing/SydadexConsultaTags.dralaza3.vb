Imports System.Runtime.CompilerServices

' The tags written on a query (<<targetTable='x'>>, SqlStm.Tag), as BULK INSERT reads them (DralaZa BulkInsertAction).
Public Module ExtensionesDeSydadexConsultaTags

    ''' <summary>The tags of the query by name; empty when it has none.</summary>
    <Extension> Public Function Tags(query As ISydadexConsulta) As StringDictionary(Of Object)
        Return If(TryCast(query, SqlStm)?.Tag?.Dic, New StringDictionary(Of Object))
    End Function

End Module
