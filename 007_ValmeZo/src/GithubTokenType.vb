' The two kinds of GitHub token, labelled through Literals. OAuth's EnumMember value gives it the
' text "oauth" for serializers that honor that attribute.
#Region "Imports"

Imports System.Runtime.Serialization
Imports Sydadex.Sql
Imports ValmeZo.Language

#End Region

#Region "Enumeraciones"

Public Enum GithubTokenType

    <Description(GetType(Literals), NameOf(Literals.ConnectionWithGithubOAuthBetweenParentheses))>
    <EnumMember(Value:="oauth")>
    OAuth

    <Description(GetType(Literals), NameOf(Literals.PersonalAccessToken))>
    AccessToken

End Enum

#End Region
