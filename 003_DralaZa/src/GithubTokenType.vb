' Names the two GitHub token kinds, each with a Description attribute that points at a Literals
' entry by name.
Imports ValmeZo.Language
Imports Sydadex.Sql

Public Enum GithubTokenType
    <Description(GetType(Literals), NameOf(Literals.ConnectionWithGithubOAuthBetweenParentheses))> OAuth
    <Description(GetType(Literals), NameOf(Literals.PersonalAccessToken))> AccessToken
End Enum
