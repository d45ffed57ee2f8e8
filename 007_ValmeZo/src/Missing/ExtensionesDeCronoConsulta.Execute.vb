Imports System.Data
Imports System.Runtime.CompilerServices
Imports Sydadex.Sql

''' <summary>
''' A query's rows, as FOR EACH, ACTIONS and PUBLISH NORTEREN read them: the query runs as an
''' ExecuteQueryAction on the engine (on the given data source when there is one).
''' </summary>
Partial Public Module ExtensionesDeCronoConsulta
    <Extension> Public Function ExecuteQuery(query As ICronoConsulta, engine As EngineContext) As DataTable
        Return ExecuteQueryAction.Execute(query.ToQueryStatement, engine, Nothing)
    End Function

    <Extension> Public Function Execute(query As ICronoConsulta, engine As EngineContext) As DataTable
        Return query.ExecuteQuery(engine)
    End Function

    <Extension> Public Function Execute(query As ICronoConsulta, connection As IDataSource) As DataTable
        Return ExecuteQueryAction.Execute(query.ToQueryStatement, New EngineContext, connection)
    End Function
End Module
