Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ISessionActionEntity
    Property ActionId As Integer
    Property Session As SessionEntity
    Property SessionActionType As SessionActionType
    Property [Date] As Date
    Property SecondsDuration As Int32?
    Property Message As String
End Interface
