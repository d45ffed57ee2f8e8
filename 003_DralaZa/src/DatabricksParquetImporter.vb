' Loads a Parquet file into a Databricks table in three stages: upload, copy and cleanup.
' StageFile requires a staging volume on the connection, gets a local copy of the file through the
' base class, and uploads it over the Files REST API into a freshly named folder of that volume.
' It returns the volume path of the uploaded file. CopySql wraps that path in a COPY INTO
' statement, and RemoveStagedFile runs a REMOVE statement on it.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Sydadex
Imports ValmeZo
Imports Sydadex.Sql

Public Class DatabricksParquetImporter
	Inherits CopyStatementParquetImporter

	Public Sub New(ds As IDataSource, targetTable As IIdentifier)
		MyBase.New(ds, targetTable)
	End Sub

	Protected Overrides Function StageFile(fileEntry As FileEntry, engine As EngineContext) As String
		' The check runs before any local copy or upload, so a connection with no staging volume
		' fails without touching the network.
		If DirectCast(DataSource, DatasourceDatabricks).StagingVolume.IsNullOrEmpty Then Throw New SydadexException(Language.Literals.ItIsNecessaryToDefineTheDoubleQuotesStagingVolumeOfThisDatabricksConnection)
		Return UploadToVolume(GetLocalFile(fileEntry, engine), engine)
	End Function

	Private Function UploadToVolume(dataFile As IO.FileInfo, engine As EngineContext) As String
		Dim databricks = DirectCast(Me.DataSource, DatasourceDatabricks)

		engine?.WriteText(String.Format(Language.Literals.UploadingParameterBetweenQuotesToParameterBetweenQuotes, dataFile.Name, "Databricks"))

		' The staging folder is the volume path, with any trailing slash cut, plus a new
		' sydadex/<month>/<day>-<random hex> folder. Each import therefore writes to its own
		' folder.
		Dim stagingFolder = $"{databricks.StagingVolume.TrimFinalSlash}/{ParquetImporter.NewStagingFolder}"
		Dim volumeFilePath = $"{stagingFolder}/{dataFile.Name}"

		' Databricks Files API (and Unity Catalog volumes in general) uses oauth/bearer token auth.
		Dim authorizationHeader = $"Bearer {databricks.Token}".NoTranslate

		' The directory PUT runs first so the file PUT below has an existing parent. A failure in
		' either call is rethrown as one SydadexException that names the file and the staging
		' folder.
		Try
			' Create the entire hierarchy as DIRECTORY if not existing (recursive).
			HttpPut(FilesApiUrl(databricks.Host, "directories", stagingFolder).ToUri, String.Empty, MimeType.PlainText, authorizationHeader)
			' Upload bytes as octet-stream with overwrite=true
			Using stream = dataFile.OpenRead()
				' The file is sent as a stream and is not read whole into memory.
				Using streamContent = New StreamContent(stream)
					streamContent.Headers.ContentType = New MediaTypeHeaderValue("application/octet-stream")

					' The 30-minute timeout covers large uploads.
					Dim options As New HttpClientOptions With {
						.Method = HttpMethod.Put,
						.AuthorizationHeader = authorizationHeader,
						.PostContent = streamContent,
						.Timeout = TimeSpan.FromMinutes(30)
					}

					' With overwrite=true, a file of the same name in the folder is replaced. The
					' response body is read and discarded.
					Call $"{FilesApiUrl(databricks.Host, "files", volumeFilePath)}?overwrite=true".NoTranslate.ToUri.DownloadString(options)
				End Using
			End Using
		Catch ex As Exception
			Throw New SydadexException(String.Format(Language.Literals.CouldNotUploadParameterBetweenQuotesToParameterBetweenQuotes, dataFile.Name, stagingFolder), ex, False)
		End Try

		' The volume path is returned, not the HTTPS URL, because COPY INTO and REMOVE address the
		' file by volume path.
		Return volumeFilePath
	End Function

	Friend Shared Function FilesApiUrl(host As String, kind As String, volumePath As String) As String

		Dim encodedPath = volumePath.Split("/"c).Select(Function(s) Uri.EscapeDataString(s)).Join("/")
		Return $"https://{host.Trim.TrimEnd("/"c)}/api/2.0/fs/{kind}{encodedPath}"
	End Function

	Protected Friend Overrides Function CopySql(targetPath As String) As String

		Dim fullTableName = TargetTable.TableNameForDialect(DataSource.Dialect)

		Dim sb As New Text.StringBuilder

		sb.AppendLine($"COPY INTO {fullTableName}".NoTranslate)
		' The staged path goes in single quotes as a string literal.
		sb.AppendLine($"FROM {targetPath.EntrecomillaSimple}".Tabulado.NoTranslate)
		sb.AppendLine("FILEFORMAT = PARQUET".Tabulado)
		' Forzamos la carga aunque algún archivo ya haya sido cargado antes.
		sb.AppendLine("COPY_OPTIONS ('force' = 'true')".Tabulado)

		Return sb.ToString.TrimAllWhitespace
	End Function

	''' <summary>
	''' Runs the REMOVE statement through the data source, so the staged file is deleted with the
	''' connection's own credentials.
	''' </summary>
	Protected Overrides Sub RemoveStagedFile(targetPath As String, engine As EngineContext)

		Const Message As String = "Eliminando storage temporal en Databricks"

		Dim sqlEliminarStorage = RemoveSql(targetPath)
		Me.DataSource.ExecuteVanillaNonQuery(sqlEliminarStorage, Message, engine)
	End Sub

	Protected Friend Function RemoveSql(targetPath As String) As String
		Return $"REMOVE '{targetPath}';".NoTranslate
	End Function
End Class
