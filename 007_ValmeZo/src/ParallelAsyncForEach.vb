Imports Sydadex.Sql

Public MustInherit Class ParallelAsyncForEach
    Implements IStatic

    ''' <summary>
    ''' Ejecuta operaciones asíncronas sobre los elementos de la colección (equivalente asíncrono de PARALLEL.FOREACH)
    ''' </summary>
    ''' <typeparam name="T">parámetro con que se llamará al método delegate</typeparam>
    ''' <param name="source">Listado de ejecuciones que se irán pasando como parámetro al action</param>
    ''' <param name="action">función asíncrona a ejecutar en cada uno de los elementos del listado</param>
    ''' <param name="maxDegreeOfParallelism">Número de elementos que se procesarán en paralelo</param>
    ''' <returns>Task</returns>
    Public Shared Async Function ForEach(Of T)(source As IEnumerable(Of T), action As Func(Of T, Task), Optional maxDegreeOfParallelism As Integer = 15) As Task

        ' The source is enumerated only once, here.
        Dim list As List(Of T) = source.ToList()

        While list.Count > 0
            ' Runs in fixed batches, not as a sliding window: 40 items at 15 run as 15, 15 and 10,
            ' and each batch waits for its slowest item. An exception stops the remaining batches.
            Await Task.WhenAll(list.Take(maxDegreeOfParallelism).Select(Function(item) action.Invoke(item)))
            list = list.Skip(maxDegreeOfParallelism).ToList()
        End While
    End Function

End Class
