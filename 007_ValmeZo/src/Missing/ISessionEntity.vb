Imports Sydadex.Sql

''' <summary>
''' Members read off the classes that implement it.
''' </summary>
Public Interface ISessionEntity
    Property SessionGuid As String
    Property CreationDate As Date
    Property ApplicationName As String
    Property ApplicationVersion As String
    Property UserDevice As UserDeviceEntity
End Interface
