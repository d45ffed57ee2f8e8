' Formatting options for a column's numbers, dates and currency values, kept for web display.
Imports Sydadex.Sql

<SDL("COLUMN FORMAT", SerializationModes.IgnoreSecrets)>
Public Interface IColumnFormatWeb

    Property ColumnFormatType As ColumnFormatType
    Property NumberDecimalDigits As Integer
    Property ShowThousandsSeparator As Boolean
    Property DateFormat As String
    Property CurrencySymbol As String

End Interface
