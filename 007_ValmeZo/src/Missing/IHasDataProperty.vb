Imports Sydadex.Sql

''' <summary>
''' An action or view whose Data query gives one row per child: GetChilds builds a child from each row,
''' ExecuteDataActions runs them (in parallel when asked) and ConcatenateTables joins their tables.
''' </summary>
Public Interface IHasDataProperty
    Property Data As IQueryStatement
    Property ParallelExecution As Boolean
    Property MaxDegreeOfParallelism As Integer
End Interface
