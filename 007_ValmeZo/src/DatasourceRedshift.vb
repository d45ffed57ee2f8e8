Imports System.Text.Json.Serialization
Imports System.Text.RegularExpressions
Imports Sydadex.Sql

''' <summary>
''' PostgreSQL-protocol settings plus AWS credentials that are supplied separately under
''' CredentialsName.
''' </summary>
<SDL("REDSHIFT CONNECTION")>
<Image(Images16.Redshift, Images32.Redshift)>
Public Class DataSourceRedshift

    Inherits DataSourcePostgreSqlBase
    Implements IDataSourceWithExternalCredentials

    ''' <summary>
    ''' The base constructor has already set 5432, so this assignment changes the default to 5439.
    ''' </summary>
    Public Sub New()

        Dialect = SqlDialect.Redshift
        Port = 5439

    End Sub

    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property ConnectionString As String
        Get
            ' Always throws. Code that opens Redshift connections must not read this property.
            Throw New NotExpectedException
        End Get
    End Property

    ''' <summary>
    ''' Only the name is stored. Credentials is not serialized and must be supplied again through
    ''' SetCredentials after loading.
    ''' </summary>
    <JsonPropertyOrder(2)>
    Public Property CredentialsName As String Implements IDataSourceWithExternalCredentials.CredentialsName
    <JsonIgnore>
    Public Property Credentials As AmazonCredentials
    Public Sub SetCredentials(credentials As IVendorCredentials) Implements IDataSourceWithExternalCredentials.SetCredentials
        ' Any other type, including Nothing, throws. The ?. lets the error message be built even
        ' when credentials is Nothing.
        If TypeOf credentials Is AmazonCredentials Then
            Me.Credentials = DirectCast(credentials, AmazonCredentials)
        Else
            Throw New NotExpectedException(String.Format(Language.Literals.ParameterBetweenQuotesDoesNotSupportCredentialsOfTypeParameterBetweenQuotes, Me.GetType.Name, credentials?.GetType.Name))
        End If
    End Sub

    Private _DataProviderType As DataProviderType = DataProviderType.Redshift
    <JsonIgnore>
    <NoSerialize>
    Public Overrides ReadOnly Property DataProviderType As DataProviderType
        Get
            Return _DataProviderType
        End Get
    End Property

    Private _IamRole As String
    ''' <summary>
    ''' IAM role ARN used for COPY/UNLOAD operations (passed as IAM_ROLE in COPY/UNLOAD SQL).
    ''' Example: arn:aws:iam::123456789012:role/MyRedshiftRole
    ''' Left null to indicate using access keys instead of a role.
    ''' </summary>
    Public Property IamRole As String
        Get
            Return _IamRole
        End Get
        Set(value As String)
            _IamRole = value
        End Set
    End Property

    Private _StagingFileStoreName As String
    ''' <summary>
    ''' Name of an AWS file store (S3 bucket) used for COPY/UNLOAD operations
    ''' </summary>
    Public Property StagingFileStoreName As String
        Get
            Return _StagingFileStoreName
        End Get
        Set(value As String)
            _StagingFileStoreName = value
        End Set
    End Property

    ''' <summary>
    ''' Validates the basic format of an IAM role ARN for Redshift COPY operations.
    ''' </summary>
    ''' <param name="role">The role ARN string to validate.</param>
    ''' <returns>True when the role is empty (meaning access keys will be used) or matches the expected IAM role ARN pattern; otherwise False.</returns>
    Public Shared Function IsValidIamRole(role As String) As Boolean
        ' No role means access keys are used, so null or empty counts as valid.
        If role.IsNullOrEmpty Then
            Return True
        End If
        ' Accepts the aws, aws-cn and aws-us-gov partitions, an account of exactly 12 digits, and
        ' a role path made of word characters and + = , . @ / -.
        Return Regex.IsMatch(role, "^arn:aws(-cn|-us-gov)?:iam::\d{12}:role/[\w+=,.@/-]+$")
    End Function

End Class
