''' <summary>
''' Where an export writes what it reads from its source (FileTarget: a file): the actions that do it.
''' </summary>
Public MustInherit Class ExportTarget

    Public MustOverride ReadOnly Property Name As String

    Public MustOverride Function CreateActions(source As ExportSource) As IEnumerable(Of EngineAction)

End Class
