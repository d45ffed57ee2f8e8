''' <summary>
''' Integer-backed line status: Normal 0, Added 1, Deleted 2.
''' </summary>
Public Enum GitLineStatus As Integer
    Normal = 0
    Added = 1
    Deleted = 2
End Enum
