' Lists the users of one Cognito user pool as a view, adding three user attributes as extra
' columns beside the fixed user properties. PoolId must be set before FillRows runs, because it is
' the only input that chooses the pool.
Imports Amazon.CognitoIdentityProvider.Model
Imports Sydadex.Sql

<Name("Aws$cognito_users")>
Public Class CognitoUsersSydadexView : Inherits AwsSydadexView(Of UserType) : Implements CloudSydadexView
    Public Const ViewName As String = "aws.cognito_users"
    Public Shared ReadOnly Identifier As IIdentifier = ViewName.ToIdentifier

    Property PoolId As String

    Public Overrides Sub FillRows(context As TranspileContext)
        Dim users = client.CognitoClient.ListUsers(PoolId)
        For Each user In users
            AddRow(user,
                   {
                    GetAttribute(user, "sub"),
                    GetAttribute(user, "email"),
                    GetAttribute(user, "email_verified")
            })
        Next
    End Sub

    Private Function GetAttribute(user As UserType, attName As String) As KeyValuePair(Of String, Object)
        ' Names are compared with EsEquivalente. When nothing matches, FirstOrDefault gives
        ' Nothing and ?. carries it through, so a user without email_verified yields
        ' ("email_verified", Nothing).
        Dim value = user.Attributes.Where(Function(att) att.Name.EsEquivalente(attName)).FirstOrDefault?.Value
        Return KeyValue(attName, value)
    End Function

    Overrides ReadOnly Property PropertyNames As IEnumerable(Of String)
        Get
            Return {NameOf(UserType.Username),
NameOf(UserType.UserStatus),
NameOf(UserType.UserCreateDate),
NameOf(UserType.UserLastModifiedDate)}
        End Get
    End Property
End Class
