Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

Partial Public Module ExtensionesDeDataSource

    ''' <summary>A context whose connection is the data source (as Cube and Database build theirs).</summary>
    <Extension> Public Function EngineContext(ds As IDataSource) As EngineContext
        Return New EngineContext With {.Connection = ds}
    End Function

End Module
