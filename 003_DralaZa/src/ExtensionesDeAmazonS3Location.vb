' Extension helpers for IAmazonS3Location that set a location's bucket and key, build its address,
' and run S3 existence checks and deletes through a client built from the location's own
' credentials. Initialize should run first, because the other helpers read Key and Bucket.
Imports ValmeZo
Imports Sydadex.Sql

Friend Module ExtensionesDeAmazonS3Location

	<Runtime.CompilerServices.Extension>
	Sub Initialize(location As IAmazonS3Location, bucket As AmazonS3Bucket, path As String)
		' The leading slash is trimmed so the key is relative to the bucket, e.g. "/data/a.csv"
		' becomes "data/a.csv".
		location.Key = path.TrimStartingSlash
		location.Bucket = bucket
	End Sub

	<Runtime.CompilerServices.Extension>
	Function GetLocalizator(location As IAmazonS3Location) As String
		Return $"{location.Bucket.FilesUri}{location.Key}"
	End Function

	<Runtime.CompilerServices.Extension>
	Function BucketName(location As IAmazonS3Location) As String
		Return location.Bucket.BucketName
	End Function

	<Runtime.CompilerServices.Extension>
	Function CreateS3Client(location As IAmazonS3Location) As S3Client
		If location.Credentials IsNot Nothing Then
			Dim con = New AmazonClient(location.Credentials)
			' A custom service URL is applied only for generic S3 services. Without credentials, a
			' default client is used.
			If location.Bucket.IsGenericS3Service Then
				con.UrlService = location.Bucket.UrlService
			End If
			Return con.S3
		Else
			Return New AmazonClient().S3
		End If
	End Function

	<Runtime.CompilerServices.Extension>
	Function CheckExists(location As IAmazonS3Location) As Boolean
		Dim s3 = location.CreateS3Client
		Try
			Return s3.ExistsObject(location.BucketName, location.Key)
		Catch ex As Exception
			Return False
		End Try
	End Function

	<Runtime.CompilerServices.Extension>
	Sub DeleteLocation(location As IAmazonS3Location)
		Dim s3Key = location.Key.ToWebSlashes()
		Dim s3 = location.CreateS3Client
		s3.DeleteObject(location.BucketName, s3Key)
	End Sub

	<Runtime.CompilerServices.Extension>
	Function GetParentDirectory(location As IAmazonS3Location) As AmazonS3DirectoryLocation
		Dim newdir = location.Key.PathDirectory
		If newdir Is Nothing Then Return Nothing
		Return location.Bucket.CreateDirectoryLocation(newdir, location.Credentials)
	End Function

End Module
