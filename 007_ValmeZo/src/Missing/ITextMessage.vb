Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ITextMessage
    Property Text As String
    Property Style As MessageStyle
End Interface
