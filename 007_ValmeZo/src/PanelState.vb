Imports Sydadex.Sql

''' <summary>
''' Panel states; Undefined is implicitly 0, so the written values 1 to 5 follow it without a gap.
''' </summary>
<Serializable> Public Enum PanelState
    Undefined
    Pending = 1
    PendingSelection = 2
    Executing = 3
    Updated = 4
    UpdatedWithErrors = 5
End Enum
