' Names the wait statistics view and its result columns. Each constant matches, in order, an alias
' of the SQL Server query in the other part of this partial class.
Imports Sydadex.Sql

<Sydadex.Sql.Name("sydadex$wait_stats")>
Partial Public Class WaitStatsSydadexView
    Inherits DialectSydadexView
    Implements Sydadex.Sql.DatabaseSydadexView

#Region "Sydadex sql"
    Public Const ViewName As String = "sydadex.wait_stats"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier()


    Public Const WaitTypeColumnName As String = "wait_type"
    Public Const TasksCountColumnName As String = "tasks_count"
    Public Const WaitSecondsColumnName As String = "wait_seconds"
    Public Const MaxWaitSecondsColumnName As String = "max_wait_seconds"
    Public Const ResourceWaitSecondsColumnName As String = "resource_wait_seconds"
    Public Const SignalWaitSecondsColumnName As String = "signal_wait_seconds"
    ''' <summary>
    ''' A percentage of all wait time left after the exclusions, scaled to 100 rather than 1.
    ''' </summary>
    Public Const PctTotalColumnName As String = "pct_total"


#End Region

End Class
