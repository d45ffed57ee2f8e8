''' <summary>
''' The explicit values keep each member's number stable if members are reordered.
''' </summary>
Public Enum CommitProperties As Integer
    Message = 0
    Author = 1
End Enum
