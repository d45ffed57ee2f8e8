''' <summary>
''' Server files shown as a List (0) or a Tree (1).
''' </summary>
Public Enum ServerFilesDisplayMode
    List
    Tree
End Enum
