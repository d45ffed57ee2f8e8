' Describes an application message with optional link text and URI; each is described by a
' localized literal and is not serialized when left at its default.
Imports Sydadex.Sql

<SDL("APPLICATION MESSAGE")>
Public Class ApplicationMessageDefinition

    <Sql.DontSerializeDefaultValue, Description(GetType(Language.Literals), "Message")>
    Public Property Message As String

    <Sql.DontSerializeDefaultValue, Description(GetType(Language.Literals), "LinkText")>
    Public Property LinkText As String

    <Sql.DontSerializeDefaultValue, Description(GetType(Language.Literals), "LinkUrl")>
    Public Property LinkUri As Uri
End Class
