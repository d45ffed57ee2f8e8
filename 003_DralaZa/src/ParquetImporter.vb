' Base for the per-database Parquet loaders. Import first cleans the target table if it exists,
' then creates it from the file's Parquet schema if it is missing. It then hands the load to
' ImportCore, and in a Finally deletes every temporary location registered along the way.
' GetLocalFile supplies a local copy of the source, and subclasses register their own staged
' copies through RegisterTemp.
Imports System.Collections.Generic
Imports Sydadex
Imports ValmeZo
Imports Sydadex.Sql

Public MustInherit Class ParquetImporter

	Protected ReadOnly DataSource As IDataSource
	Protected ReadOnly TargetTable As IIdentifier

	Private ReadOnly TempLocations As New List(Of FileLocation)
	''' <summary>
	''' Cached on the first GetLocalFile call. Later calls return it whatever fileEntry they pass.
	''' </summary>
	Private LocalFile As IO.FileInfo

	Protected MustOverride Sub ImportCore(fileEntry As FileEntry, timeout As Integer, engine As EngineContext)

	Sub New(ds As IDataSource, targetTable As IIdentifier)
		Me.DataSource = ds
		Me.TargetTable = targetTable
	End Sub

	Public Sub Import(fileEntry As FileEntry, cleanMode As CleanTableMode, timeout As Integer, engine As EngineContext)
		Try
			' Cleaning runs before creation and is skipped when the table does not exist yet.
			CleanTableIfNeeded(cleanMode, engine)
			CreateTableIfNotExists(fileEntry, engine)

			ImportCore(fileEntry, timeout, engine)
		Finally
			' Runs in a Finally so temporary copies are also removed when the import fails.
			DeleteTempLocations(engine)
		End Try
	End Sub

	Protected Overridable Sub CreateTableIfNotExists(fileEntry As FileEntry, engine As EngineContext)
		If DataSource.ExistsTable(TargetTable) Then Exit Sub

		' The CREATE TABLE statement is derived from the local file's Parquet schema. This also
		' fills the LocalFile cache that ImportCore reuses.
		Dim sqlCreate = ExtensionesDeString.GetCreateTableFromParquet(GetLocalFile(fileEntry, engine), TargetTable, DataSource.Dialect)
		DataSource.ExecuteNonQuery(sqlCreate)
	End Sub

	Private Sub CleanTableIfNeeded(cleanMode As CleanTableMode, engine As EngineContext)
		If DataSource.ExistsTable(TargetTable) = False Then Exit Sub
		CleanTableAcion.Execute(TargetTable.FullName, cleanMode, DataSource, engine)
	End Sub

	Protected Friend Shared Function NewStagingFolder() As String
		Dim FechaHoy = Date.Now
		' Produces sydadex/<month>/<day>-<random hex> from the local date. The random suffix keeps
		' same-day staging folders apart.
		Return $"sydadex/{FechaHoy.ToYYYYMM}/{FechaHoy.ToYYYYMMDD}-{Sydadex.Sql.Maths.RandomHex(8)}"

	End Function

	Protected Function GetLocalFile(fileEntry As FileEntry, engine As EngineContext) As IO.FileInfo
		If LocalFile Is Nothing Then
			' Files that are already local are used in place and never registered, so they are
			' never deleted.
			If TypeOf fileEntry.FileLocation Is FileInfoLocation Then
				LocalFile = fileEntry.FileLocation.Cast(Of FileInfoLocation).File
			Else
				LocalFile = CopyToTempFileInfo(fileEntry.FileLocation, engine)
				RegisterTemp(LocalFile.ToFileLocation)
			End If
		End If
		Return LocalFile
	End Function

	Protected Function CopyToTempFileInfo(sourceFile As FileLocation, engine As EngineContext) As IO.FileInfo
		Using LogMessage = engine.StartText($"Saving '{sourceFile.FileName}' locally")
			Dim TempFile = sourceFile.GetAsFileInfo
			LogMessage.Finish($"Saved {$"'{sourceFile.Localizator}'"} into {$"'{TempFile.FullName}'"}")

			Return TempFile
		End Using
	End Function

	Protected Sub RegisterTemp(location As FileLocation)
		TempLocations.Add(location)
	End Sub

	Private Sub DeleteTempLocations(engine As EngineContext)
		For Each location In TempLocations
			Using LogMessage = engine.StartText($"Deleting {location.Localizator}")
				Try
					location.Delete()
					LogMessage.Finish($"Deleted file '{location.Localizator}'")
				Catch ex As Exception
					LogMessage.Text = $"Could not delete file {location.Localizator}: {ex.Message}"
					LogMessage.Style = MessageStyle.Error
				End Try
			End Using
		Next
		' The list is cleared so a later Import does not try the same deletions again.
		TempLocations.Clear()
	End Sub
End Class
