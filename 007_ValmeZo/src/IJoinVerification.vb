' The outcome of verifying a join: message, result style, date and optional duration.
Imports Sydadex.Sql

<SDL("JOIN VERIFICATION", SerializationModes.IgnoreSecrets)>
Public Interface IJoinVerification

    Property Message As String
    Property ResultType As MessageStyle
    Property [Date] As Date
    Property Duration As Double?

End Interface
