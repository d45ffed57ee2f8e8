' Describes the licence, application, machine and user details that identify one session start.
Imports Sydadex.Sql

<SDL("INIT SESSION")>
Public Interface IInitSession
    Property LicenceKey As String
    Property ApplicationName As String
    Property ApplicationVersion As String
    Property MachineName As String
    Property UserName As String
End Interface
