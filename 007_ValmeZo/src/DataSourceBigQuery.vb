' BigQuery connection settings: a project, an optional region and named external credentials. It
' has no connection string. SetCredentials accepts only Google API credentials.
Imports System.ComponentModel.DataAnnotations
Imports System.Text.Json.Serialization
Imports Sydadex.Sql

<SDL("BIG QUERY CONNECTION")>
<Image(Images16.BigQuery, Images32.BigQuery)>
Public Class DataSourceBigQuery
    Inherits DataSourceBase
    Implements IDataSourceWithExternalCredentials

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType = Common.DataProviderType.BigQuery

    Sub New()
        ' Replaces the SQL Server default dialect inherited from the base class.
        Dialect = SqlDialect.BigQuery
    End Sub

    <JsonIgnore>
    Public Overrides ReadOnly Property ConnectionString As String
        Get
            ' Reading this property always throws, because this source connects with ProjectId and
            ' Credentials instead of a connection string.
            Throw New NotExpectedException()
        End Get
    End Property

    <Required>
    Public Property ProjectId As String

    Public Property Region As String

    Public Property CredentialsName As String Implements IDataSourceWithExternalCredentials.CredentialsName

    <JsonIgnore>
    Public Property Credentials As GoogleApisCredentials

    ' that method implements the interface IDataSourceWithExternalCredentials
    ' and validates the vendor credential type inside itself
    Public Sub SetCredentials(credentials As IVendorCredentials) Implements IDataSourceWithExternalCredentials.SetCredentials
        ' TypeOf is False for Nothing, so a null argument also throws; the message then has an
        ' empty type name because of the ?. operator.
        If Not TypeOf credentials Is GoogleApisCredentials Then Throw New NotExpectedException(String.Format(Language.Literals.ParameterBetweenQuotesDoesNotSupportCredentialsOfTypeParameterBetweenQuotes, Me.GetType().Name, credentials?.GetType().Name))
        Me.Credentials = CType(credentials, GoogleApisCredentials)
    End Sub

End Class
