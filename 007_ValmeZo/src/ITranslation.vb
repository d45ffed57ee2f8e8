' One stored translation: language, text, an automatic flag, a hash and a date.
Imports Sydadex.Sql

<SDL("TRANSLATION")>
Public Interface ITranslation
    Property Language As Languages
    Property Translate As String
    Property Automatic As Boolean
    Property Hash As String
    Property [Date] As Date
End Interface
