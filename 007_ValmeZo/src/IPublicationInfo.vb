' Describes a publication by its date, user and machine, with a text summary.
Imports Sydadex.Sql

<SDL("PUBLICATION INFO")>
Public Interface IPublicationInfo

    Property [Date]() As Date

    Property WindowsUser() As String

    Property MachineName() As String

    Function Description() As String

End Interface
