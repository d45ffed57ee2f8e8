' Gives views a DataTable by one of two paths: subclasses build their own table in
' IndividualTable, while a set Data query switches Table to the inherited concatenation path.
Imports Sydadex.Sql

Public MustInherit Class DataTableWithDataPropertySydadexView
    Inherits DataTableCronoView
    Implements IHasDataProperty

    Public Property Data As IQueryStatement Implements IHasDataProperty.Data
    Public Property ParallelExecution As Boolean = False Implements IHasDataProperty.ParallelExecution
    Public Property MaxDegreeOfParallelism As Integer = 10 Implements IHasDataProperty.MaxDegreeOfParallelism
    Public MustOverride Function IndividualTable(context As TranspileContext) As DataTable
    ''' <summary>
    ''' Data takes priority: IndividualTable runs only while Data is Nothing.
    ''' </summary>
    Public Overrides Function Table(context As TranspileContext) As DataTable
        If Me.Data IsNot Nothing Then
            Return Me.ConcatenateTables(context)
        End If

        Return IndividualTable(context)
    End Function

End Class
