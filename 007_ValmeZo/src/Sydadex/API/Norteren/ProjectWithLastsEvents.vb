' Holds a project together with its recent events and derives its last finished event and its
' overall status from them. NorterenEvent is one run record with its timing, status and content.
Imports ValmeZo
Imports Sydadex.API.Norteren
Imports Sydadex.Sql
Namespace Global.Sydadex.API.Norteren
    Public Class ProjectWithLastsEvents
        Inherits NorterenProject
        Public Property LastEvents As IEnumerable(Of NorterenEvent)
        Public ReadOnly Property LastEvent As NorterenEvent
            Get
                ' Skips events still Executing and takes the one with the latest EndDate. Events
                ' without an EndDate sort last in descending order, and a null or all-running list
                ' gives Nothing.
                Return LastEvents.EmptyIfNull().Where(Function(e) e.Status <> ExecutionStatus.Executing).OrderByDescending(Function(e) e.EndDate).FirstOrDefault
            End Get
        End Property
        Public ReadOnly Property Status As ExecutionStatus
            Get
                ' No events gives Waiting, and a single event gives its own status even while it
                ' runs. When several events are all running, the result is Executing; otherwise at
                ' least one has finished, so LastEvent exists. For example, Executing and Error
                ' give Error.
                If Global.Sydadex.Sql.ExtensionesDeEnumerable.IsNullOrEmpty(LastEvents) Then Return ExecutionStatus.Waiting
                If LastEvents.Count = 1 Then Return LastEvents.Single.Status
                If LastEvents.All(Function(e) e.Status = ExecutionStatus.Executing) Then Return ExecutionStatus.Executing
                Return LastEvent.Status
            End Get
        End Property
    End Class
End Namespace
Namespace Global.Sydadex.API.Norteren
    Public Class NorterenEvent
        Public Property ProjectName As String
        Public Property Id As String
        Public Property NorterenId As String
        Public Property Name As String
        Public Property StartDate As DateTimeOffset?
        Public Property EndDate As DateTimeOffset?
        Public Property Status As ExecutionStatus
        Public Property ContentType As String
        Public Property Content As String
        Public Property Duration As Double?
        Public Property Token As String
        Public Property StoragePath As String
    End Class
End Namespace
