' Holds a company's deployment settings: signing certificate name, storage bucket name, build and
' resource folders, licence files and release names.
Imports System.IO
Imports System.Runtime
<Sql.SDL("COMPANY DEPLOY CONFIGURATION")>
Public Class CompanyDeployConfiguration

	Public Property CertificateName As String

    Public Property BucketName As String
        ''' <summary>
        ''' Builds a new bucket object from the current BucketName on every call, so nothing is
        ''' cached and a changed name takes effect on the next call.
        ''' </summary>
        Public Function AmazonBucket() As AmazonS3Bucket
            Return New AmazonS3Bucket(BucketName)
        End Function

    Public Property BuildDirectory As DirectoryInfo
    Public Property EULA As FileInfo
    Public Property NugetEULA As FileInfo

    Public Property ResourcesDirectory As DirectoryInfo
    Public Property ReleaseNames As IEnumerable(Of String)

End Class
