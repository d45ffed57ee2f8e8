Imports System.Linq
Imports Sydadex
Imports ValmeZo
Imports Sydadex.Sql

Public Class RedshiftParquetImporter
	Inherits CopyStatementParquetImporter

	Public Sub New(ds As IDataSource, targetTable As IIdentifier)
		MyBase.New(ds, targetTable)
	End Sub

	Protected Overrides Function StageFile(fileEntry As FileEntry, engine As EngineContext) As String
		Dim Location As AmazonS3FileLocation
		' This branch tests the store type but casts the location, so files in an Amazon store
		' must have an AmazonS3FileLocation. Otherwise DirectCast throws InvalidCastException.
		If TypeOf fileEntry.FileStore Is AmazonFileStore Then
			Location = DirectCast(fileEntry.FileLocation, AmazonS3FileLocation)
		Else
			Location = CopyToStagingFileStore(fileEntry.FileLocation, engine)
			RegisterTemp(Location)
		End If
		Return $"s3://{Location.BucketName}".ToUri.CombineUrl(Location.PathFromRoot).ToString
	End Function

	Protected Friend Overrides Function CopySql(s3Location As String) As String

		Dim sb As New Text.StringBuilder

		Dim fullTableName = TargetTable.TableNameForDialect(DataSource.Dialect)
		sb.AppendLine($"COPY {fullTableName}".NoTranslate)
		sb.AppendLine($"FROM '{s3Location}'".NoTranslate)
		' The role is single-quoted. When the connection has no IamRole, QuotedRole is Nothing and
		' the clause becomes IAM_ROLE default.
		Dim QuotedRole As String = Cast(Of DataSourceRedshift)(DataSource).IamRole?.EntrecomillaSimple
		Dim IamRole As String = QuotedRole.NullIfEmpty.IfIsNull("default")
		sb.AppendLine($"IAM_ROLE {IamRole}".NoTranslate)
		sb.AppendLine($"FORMAT AS PARQUET;")

		Return sb.ToString
	End Function

	Private Function CopyToStagingFileStore(sourceLocation As FileLocation, engine As EngineContext) As AmazonS3FileLocation
		Dim stagingFileStoreName = Cast(Of DataSourceRedshift)(DataSource).StagingFileStoreName
		' The staging store is matched by name among the environment's Amazon stores. None found
		' raises the configuration exception, and SingleOrDefault throws if several match.
		Dim stagingFileStore = engine?.EtlEnvironment?.FileStores.EmptyIfNull.OfType(Of AmazonFileStore).Where(Function(s3) s3.Name.EsEquivalente(stagingFileStoreName)).SingleOrDefault
		If stagingFileStore Is Nothing Then Throw New SydadexException(Language.Literals.ItIsNecessaryToConfigureTheExchangeStorageFromTheRedshiftConnection)

		' The destination is the store directory, then a new staging folder, then the source's own
		' file name.
		Dim DestinationFile = stagingFileStore.DirectoryLocation(engine).CombineDirectory(ParquetImporter.NewStagingFolder).Combine(sourceLocation.FileName)
		Using LogMessage = engine.StartText($"Uploading '{sourceLocation.FileName}' to '{DestinationFile.Localizator}'")
			sourceLocation.CopyToFile(DestinationFile)
			LogMessage.Finish($"Saved {"'{0}'".StringFormat(DestinationFile.Localizator).EntreParentesis}")
		End Using

		Return DirectCast(DestinationFile, AmazonS3FileLocation)
	End Function

End Class
