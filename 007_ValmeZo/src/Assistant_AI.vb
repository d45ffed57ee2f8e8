''' <summary>
''' Two enumerations: the kinds of catalog view and of chat message.
''' </summary>
Public Enum CatalogViewType
    FullCatalog
    View
    Table
    Folder
End Enum

Public Enum ChatMessageType
    Text
    Code
    Html
    ErrorText
End Enum
