Imports System.IO
Imports System.Runtime.CompilerServices
Public Module ExtensionesDeDirectoryInfo

	''' <summary>
	''' Encuentra un archivo simple.
	''' </summary>
	<Extension> Public Function GetFile(dir As System.IO.DirectoryInfo, pattern As String) As System.IO.FileInfo
		' SingleOrDefault returns Nothing when no file matches and throws when more than one does.
		Return dir.GetFiles(pattern).SingleOrDefault()
	End Function

	''' <summary>
	''' Encuentra los ficheros o carpetas que coincidan en la carpeta proporcionada
	''' </summary>
	''' <param name="dir">Carpeta</param>
	''' <param name="pattern">Patrón, por defecto *.*</param>
	''' <param name="allDirectories">Whether to search in subdirectories or only look in the <paramref name="dir" /> directory.</param>
	<Extension> Public Function FindFileSystemInfos(dir As System.IO.DirectoryInfo, pattern As String, allDirectories As Boolean) As IEnumerable(Of System.IO.FileSystemInfo)
		Dim opt = If(allDirectories, System.IO.SearchOption.AllDirectories, System.IO.SearchOption.TopDirectoryOnly)
		Return dir.GetFileSystemInfos(pattern.IfIsNull("*"), opt)
	End Function

	''' <summary>
	''' Encuentra los ficheros que cumplen un patrón. Si incluye más de un patrón separados por ; para la busqueda de varios, debería usarse la otra función
	''' </summary>
	<Extension> Public Function FindFiles(dir As System.IO.DirectoryInfo, pattern As String, allDirectories As Boolean) As IEnumerable(Of System.IO.FileInfo)
		Return FindFiles(dir, New String() {pattern.IfIsNull("*")}, allDirectories)
	End Function

	''' <summary>
	''' Encuentra los ficheros que encajan con una serie de patrones. Son acumulativos, no exclusivos.
	''' </summary>
	<Extension> Public Function FindFiles(dir As System.IO.DirectoryInfo, patterns As IEnumerable(Of String), allDirectories As Boolean) As IEnumerable(Of System.IO.FileInfo)
		Dim opt = If(allDirectories, System.IO.SearchOption.AllDirectories, System.IO.SearchOption.TopDirectoryOnly)
		' A file matching several patterns appears once per pattern. The result is sorted by full
		' path and built fully before returning.
		Return patterns.IfIsNull({"*"}).SelectMany(Function(p) dir.GetFiles(p, opt)).OrderBy(Function(f) f.FullName).ToList()
	End Function

	<Extension> Public Function FindFilesTopDirectory(dir As DirectoryInfo, patterns As IEnumerable(Of String)) As IEnumerable(Of FileInfo)
		Return FindFiles(dir, patterns, False)
	End Function

	''' <summary>
	''' Devuelve todos los ficheros que cumplen un patrón, incluyendo los que están en subcarpetas. 
	''' No cuenta si es oculto ni si es otra cosa.
	''' </summary>
	<Extension()> Public Function FindFilesAllDirectories(dir As System.IO.DirectoryInfo, pattern As String) As IEnumerable(Of System.IO.FileInfo)
		Return FindFiles(dir, pattern, True)
	End Function

	''' <summary>
	''' Encuentra un fichero en la carpeta proporcionada
	''' </summary>
	<Extension>
	Public Function FindFile(dir As System.IO.DirectoryInfo, pattern As String) As System.IO.FileInfo
		' Searches subfolders too; throws if the pattern matches more than one file anywhere
		' below.
		Return FindFilesAllDirectories(dir, pattern).SingleOrDefault()
	End Function


	''' <summary>
	''' Busca hacia arriba una carpeta con el nombre indicado.
	''' </summary>
	<Extension> Public Function GetParent(dir As System.IO.DirectoryInfo, name As String) As System.IO.DirectoryInfo
		Do Until dir Is Nothing
			If dir.Name = name Then Return dir
			dir = dir.Parent
		Loop
		Return Nothing
	End Function

	''' <summary>
	''' Indica si algún directorio de este tiene corchetes, lo que los convierte en carga oportunista
	''' </summary>
	<Extension>
	Public Function HasBrackets(dir As System.IO.DirectoryInfo) As Boolean
		Return dir.FullName.PathParts.Any(Function(p) p.HasBrackets())
	End Function

	''' <summary>
	''' Se saca esto de aquí porque tiene varios puntos de entrada
	''' </summary>
	<Extension> Public Function CombineDirectory(base As System.IO.DirectoryInfo, name As String) As System.IO.DirectoryInfo
		Dim di = New System.IO.DirectoryInfo(System.IO.Path.Combine(base.FullName, name))
		' When any part of the combined path has brackets, the folder is resolved through
		' ToDirectoryInfo with base rather than a plain Path.Combine.
		If HasBrackets(di) Then
			Return name.ToDirectoryInfo(base)
		Else
			Return di
		End If
	End Function


	''' <summary>
	''' combina un directorio con un nombre de fichero simple.
	''' </summary>
	<Extension> Public Function Combine(dir As System.IO.DirectoryInfo, name As String) As System.IO.FileInfo
		Return System.IO.Path.Combine(dir.FullName, name).ToFileInfo(Nothing)
	End Function

	<Extension> Public Sub Clean(carpeta As System.IO.DirectoryInfo)
		' Files go first, then each subfolder is emptied and removed. The folder itself is kept.
		' The first failure throws and leaves the folder partly cleaned.
		For Each item In carpeta.GetFiles()
			item.Delete()
		Next
		For Each item In carpeta.GetDirectories()
			Clean(item)
			item.Delete()
		Next
	End Sub

	<Extension> Public Sub DeleteIfExists(dir As System.IO.DirectoryInfo, Optional log As SimpleLog = Nothing)
		If dir.ExistsNow() Then
			Try
				dir.Delete(True)
				If log IsNot Nothing Then
					log.WriteLog($"Eliminada carpeta {dir.FullName.EntrecomillaDoble()}")
				End If
			Catch ex As Exception
				Throw New SydadexException($"No se ha podido eliminar la carpeta '{dir.FullName}'", ex, False)
			End Try
		End If
		' Refreshed even when nothing was deleted, so later Exists reads on this instance match
		' the disk.
		dir.Refresh()
	End Sub

	<Extension> Public Function ExistsNow(di As DirectoryInfo) As Boolean
		' DirectoryInfo caches Exists; without the refresh a create or delete made since the last
		' read would go unseen.
		di.Refresh()
		Return di.Exists
	End Function

	''' <summary>
	''' Find all directories that are not hidden and not system
	''' </summary>
	<Extension> Public Function AllVisibleDirectories(directory As System.IO.DirectoryInfo) As IEnumerable(Of System.IO.DirectoryInfo)
		If directory IsNot Nothing AndAlso directory.Exists Then
			Return AllVisibleDirectories(New DirectoryInfo() {directory})
		End If
		Return New DirectoryInfo() {}
	End Function


	<Extension()> Public Function IsGitDirectory(dir As System.IO.DirectoryInfo) As Boolean
		Return CombineDirectory(dir, ".git").Exists()
	End Function

	<Extension> Public Sub SetAsCurrent(di As DirectoryInfo)
		If di IsNot Nothing Then
			' Changes the current directory for the whole process.
			System.IO.Directory.SetCurrentDirectory(di.FullName)
		End If
	End Sub

	<Extension()> Public Function GitDirectory(dir As System.IO.DirectoryInfo) As System.IO.DirectoryInfo
		Do Until dir Is Nothing
			If dir.IsGitDirectory() Then
				' Returns the nearest folder, this one or an ancestor, that holds ".git", with its
				' name as stored on disk.
				Return dir.DiskDirectoryInfo()
			End If
			dir = dir.Parent
		Loop
		Return Nothing
	End Function


	''' <summary>
	''' Encuentra un sólo directorio. Lanza una excepción si hay más de uno o ninguno.
	''' </summary>
	<Extension> Public Function FindSingleVisibleDirectory(ByVal directory As System.IO.DirectoryInfo, ByVal directoryName As String) As System.IO.DirectoryInfo
		Dim L = FindVisibleDirectories(directory, directoryName).ToList()
		If L.Count = 1 Then
			Return L.Single()
		Else
			If L.Count = 0 Then
				' Both the none and the many cases throw DirectoryNotFoundException; only the
				' message differs.
				Throw New System.IO.DirectoryNotFoundException($"No se ha encontrado el directorio [{directoryName}]")
			Else
				Throw New System.IO.DirectoryNotFoundException($"Existen varios directorios con el nombre [{directoryName}]")
			End If
		End If
	End Function

	<Extension> Public Function FindFirstVisibleDirectory(ByVal directory As System.IO.DirectoryInfo, ByVal directoryName As String) As System.IO.DirectoryInfo
		Return FindVisibleDirectories(directory, directoryName).FirstOrDefault()
	End Function

	''' <summary>
	''' Find all visible directory withing a given directory that have a determined name.
	''' </summary>
	<Extension> Public Function FindVisibleDirectories(directory As DirectoryInfo, directoryName As String) As IEnumerable(Of DirectoryInfo)
		Return directory.AllVisibleDirectories.Where(Function(d) d.Name.EsEquivalente(directoryName))
	End Function

	<Extension> Public Function Hidden(dir As System.IO.DirectoryInfo) As Boolean
		Try
			Return (dir.Attributes And System.IO.FileAttributes.Hidden) > 0
		Catch ex As Exception
			'El acceso en Windows a determinados directorios, como System Volume Information, se lanza excepción. No debería pasar pero entonces simplemente decimos que está oculto
			Return True
		End Try
	End Function

	''' <summary>
	''' Relative path of <paramref name="inside"/> inside <paramref name="base"/>.
	''' </summary>
	<Extension()> Public Function RelativePath(base As System.IO.DirectoryInfo, inside As System.IO.DirectoryInfo) As String
		If Not base.Contains(inside) Then
			Throw New SydadexException("El fichero no está contenido en la carpeta." _
									 .AddLine($"Directory base: {base?.ToString}") _
									 .AddLine($"Directory: {inside?.ToString}"))
		End If
		If inside.FullName.ToString.ToLowerInvariant.StartsWith(base.FullName.ToLowerInvariant) Then
			' The containment check runs first, so the prefix test is expected to pass. For
			' example, base "C:\a" and "C:\a\b\c" give "b\c", and equal folders give "".
			Return inside.FullName.Replace("/", "\").Substring(base.FullName.TrimEnd("\").Length).TrimStart("\")
		End If
		Throw New SydadexException("No se ha podido determinar si el fichero no está contenido en la carpeta.")
	End Function


	''' <summary>
	''' Relative path inside the base. Throws exceptions if not contained.
	''' </summary>
	<Extension> Public Function RelativePath(base As DirectoryInfo, fileinfo As FileInfo) As String
		If Not base.Contains(fileinfo) Then
			Throw New SydadexException("El fichero no está contenido en la carpeta." _
									 .AddLine($"Directory base: {base?.ToString}") _
									 .AddLine($"File: {fileinfo?.ToString}"))
		End If
		If fileinfo.FullName.ToString.ToLowerInvariant.StartsWith(base.FullName.ToLowerInvariant) Then
			' The +1 skips the separator. For example, base "C:\a" and "C:\a\b\f.txt" give
			' "b\f.txt".
			Return fileinfo.FullName.Substring(base.FullName.TrimEnd("\"c, "/"c).Length + 1)
		End If
		Throw New SydadexException("No se ha podido determinar si el fichero no está contenido en la carpeta.")
	End Function

	''' <summary>
	''' Relative path inside the base, or Nothing when the file is not contained.
	''' </summary>
	<Extension> Public Function RelativePathOrNothing(base As DirectoryInfo, fileinfo As FileInfo) As String
		If Not base.Contains(fileinfo) Then Return Nothing
		Return base.RelativePath(fileinfo)
	End Function

	''' <summary>
	''' Creates a file with a type DirectoryContent in the given directory
	''' </summary>
	<Extension> Public Sub CreateContentDirectoryFile(base As DirectoryInfo, name As String, Optional description As String = Nothing)
		Dim contenido = New DirectoryContent(base) With {.Name = name, .Description = description}
		base.Combine(name & ".files").WriteText(contenido.SydadexSerialize.SqlSigned)

	End Sub

	<Extension()> Public Function FindOutDirectory(dir As System.IO.DirectoryInfo, name As String) As System.IO.DirectoryInfo
		Do Until dir Is Nothing
			Dim di = dir.CombineDirectory(name)
			If di.Exists Then Return di
			dir = dir.Parent
		Loop
		' Reaching here means dir is Nothing, so no ancestor held the folder.
		Return dir
	End Function

	<Extension()> Public Function Contains(dir1 As System.IO.DirectoryInfo, file As System.IO.FileInfo) As Boolean
		Return dir1.Contains(file?.Directory)
	End Function

	<Extension()> Public Function Contains(dir1 As System.IO.DirectoryInfo, dir2 As System.IO.DirectoryInfo) As Boolean
		' A folder contains itself; otherwise dir2's parents are checked one by one up to the
		' root.
		If dir1 Is Nothing Or dir2 Is Nothing Then Return False
		If dir1.EsIgualA(dir2) Then Return True
		If dir2.Parent Is Nothing Then Return False
		Return dir1.Contains(dir2.Parent)
	End Function

	<Extension()> Public Function Contains(dir As System.IO.DirectoryInfo, path As String) As Boolean
		Dim pathF = path.TryToDirectoryInfo(Nothing)
		If pathF IsNot Nothing Then
			Return dir.Contains(pathF)
		Else
			Dim pathD = path.TryToDirectoryInfo(Nothing)
			If pathD IsNot Nothing Then
				Return dir.Contains(pathD)
			End If
		End If
		Return False
	End Function


	<Extension>
	Public Function EsIgualA(carpeta As DirectoryInfo, carpeta2 As DirectoryInfo) As Boolean
		' Two Nothing values count as equal.
		If carpeta Is Nothing And carpeta2 Is Nothing Then Return True
		If carpeta Is Nothing Or carpeta2 Is Nothing Then Return False
		' A trailing separator is ignored, so "C:\a" and "C:\a\" compare equal.
		Return (carpeta.FullName.TrimEnd("\"c, "/"c).EsIgualA(carpeta2.FullName.TrimEnd("\"c, "/"c)))
	End Function

	<Extension>
	Public Function DiskName(dir As System.IO.DirectoryInfo) As String
		Return dir.DiskDirectoryInfo.Name
	End Function

	<Extension>
	Public Function DiskDirectoryInfo(dir As System.IO.DirectoryInfo) As DirectoryInfo
		If Not dir.Exists Or dir.Parent Is Nothing Then Return dir
		' Asks each parent, from the root down, for the entry with this name so the result carries
		' the name as stored on disk. Single throws unless exactly one entry matches. A missing
		' folder or a root is returned unchanged.
		Return dir.Parent.DiskDirectoryInfo.GetFileSystemInfos(dir.Name).Single
	End Function

	''' <summary>
	''' El fichero de configuración de propiedades de la carpeta
	''' </summary>
	<Extension> Public Function ConfigFile(dir As DirectoryInfo) As FileInfo
		Return dir.Combine("directory.config")
	End Function

	<Extension> Public Function ReadHeaderProperty(Of T)(dir As DirectoryInfo, name As String) As T
		Return dir.ConfigFile.ReadHeaderProperty(Of T)(name)
	End Function

	<Extension> Public Function WriteHeaderProperty(Of T)(dir As DirectoryInfo, name As String, value As T) As T
		dir.ConfigFile.CreateIfNotExists
		dir.ConfigFile.WriteHeaderProperty(Of T)(name, value)
	End Function

	<Extension> Public Function TryReadHeaderProperty(Of T)(dir As DirectoryInfo, name As String) As T
		' Any failure reading the property returns Nothing, which is the default of T.
		Return CoreModule.Try(Of T)(Function() dir.ReadHeaderProperty(Of T)(name), Nothing)
	End Function

	<Extension> Public Function TempFile(dir As DirectoryInfo) As FileInfo
		' Only a random name is produced; the file is not created.
		Return dir.Combine($"{Maths.CreateGuid(10)}.tmp")
	End Function

	''' <summary>
	''' Devuelve el nombre completo de la carpeta, sustituyendo la carpeta de Dropbox o Git por el nombre específico
	''' </summary>
	<Extension()> Public Function FullNiceName(item As DirectoryInfo) As String
		Dim gitpath = item.GitDirectory()
		If IsInSpecialDirectory(item) Then
			Dim padre = item.SpecialDirectory()
			Return SpecialName(padre) & "\" & RelativePath(padre, item)
		Else
			Return item.FullName
		End If
	End Function


	<Extension()> Public Function CreateDirectory(dir As DirectoryInfo) As DirectoryInfo
		dir.Refresh()
		dir.Create()
		Return dir
	End Function

	<Extension()> Public Function CreateIfNotExists(dir As DirectoryInfo) As DirectoryInfo
		If dir Is Nothing Then Return dir
		If dir.ExistsNow() Then Return dir
		CreateDirectory(dir)
		dir.Refresh()
		Return dir
	End Function

	''' <summary>
	'''  Indica si el directorio brindado está dentro de esta carpeta
	''' </summary>
	<Extension()> Public Function IsContained(fileDirectory As DirectoryInfo, dir As DirectoryInfo) As Boolean
		Return dir.Contains(fileDirectory)
	End Function

	<Extension()> Public Function IsInSpecialDirectory(fileDirectory As DirectoryInfo) As Boolean
		Return fileDirectory.SpecialDirectory IsNot Nothing
	End Function

	<Extension()> Public Function IsInDropbox(dir As DirectoryInfo) As Boolean
		Dim dropbox = Directories.GetSpecialDirectory(SpecialDirectories.Dropbox)
		If dropbox IsNot Nothing AndAlso dropbox.Contains(dir) Then
			Return True
		End If
		Return False
	End Function

	<Extension()> Public Function SpecialDirectory(fileDirectory As DirectoryInfo) As DirectoryInfo
		Dim gitpath = fileDirectory.GitDirectory
		' A repository root at depth 2 or less, such as "C:\src\repo", takes precedence over the
		' special folders. Deeper repositories fall through to the special folder list.
		If gitpath IsNot Nothing AndAlso gitpath.Depth <= 2 Then
			Return gitpath
		End If
		For Each item In Directories.SpecialDirectories
			If item.Contains(fileDirectory) Then Return item
		Next
		Return Nothing
	End Function

	Friend Function SpecialName(dir As DirectoryInfo) As String
		For Each item In CoreModule.GetEnumValues(Of SpecialDirectories)()
			' Special folders are checked before the repository test, so a folder that is both
			' gets the "{special:...}" form.
			If Directories.GetSpecialDirectory(item).EsIgualA(dir) Then Return "{special:" & item.DescriptionAttribute & "}"
		Next
		If dir.IsGitDirectory Then
			Return "{git:" & dir.DiskName & "}"
		End If
		Return Nothing
	End Function

	<Extension()> Public Function ReadObject(Of T)(dir As DirectoryInfo) As T
		Dim [of] = ConfigFile(dir)
		If [of].Exists Then
			Return [of].ReadObject(Of T)
		Else
			' With no config file a new T is built instead of reading one.
			Return CType(GetType(T).Create(Nothing), T)
		End If
	End Function

	<Extension> Public Sub SaveObjectSkippingNulls(Of T)(dir As DirectoryInfo, item As T)
		ConfigFile(dir).SaveObjectSkippingNulls(item)
	End Sub

	<Extension> Public Sub SaveObject(Of T)(dir As DirectoryInfo, item As T)
		ConfigFile(dir).SaveObject(item)
	End Sub

	<Extension>
	Public Function ToGenericPathString(dir As DirectoryInfo) As GenericPathString
		If dir Is Nothing Then Return Nothing
		Return New GenericPathString(dir)
	End Function

	<Extension>
	Public Function Depth(dir As DirectoryInfo) As Integer
		' Counts the separators after trimming a trailing backslash, so "C:\a\b" gives 2, "C:\a"
		' gives 1 and the root "C:\" gives 0.
		Return dir.FullName.TrimEnd("\").Split("\").Count() - 1
	End Function

	''' <summary>
	''' returns a list with all visible directories under the given directories
	''' </summary>
	<Extension>
	Public Iterator Function AllVisibleDirectories(directories As IEnumerable(Of DirectoryInfo)) As IEnumerable(Of DirectoryInfo)
		' Breadth-first and lazy: each folder is yielded before its children are read, and the
		' starting folders themselves are yielded even if hidden. Because nothing is read until
		' enumeration, access errors appear only while iterating.
		Dim pending = New Queue(Of DirectoryInfo)(directories)
		Dim item As DirectoryInfo
		While pending.Count <> 0
			item = pending.Dequeue()
			Yield item
			' Add subdirectories
			' Loop through them to see if they have any other subdirectories
			If item.Parent Is Nothing Or Not item.Hidden And Not {"Windows", "Program Files", "Program Files (x86)", "node_modules", ".nuget", "Temp", "BAKS", "TestResults"}.Contains(item.Name) Then
				Try
					For Each d In item.GetDirectories()
						' Subfolders whose own name has brackets are neither yielded nor walked.
						If Not d.Name.HasBrackets Then
							pending.Enqueue(d)
						End If
					Next
				Catch e As UnauthorizedAccessException
				Catch e As IO.IOException

				End Try
			End If
		End While
	End Function

	''' <summary>
	''' Returns all files in the top directory.
	''' </summary>
	<Extension>
	Public Iterator Function FindFilesTopDirectory(dirs As IEnumerable(Of DirectoryInfo), pattern As String) As IEnumerable(Of FileInfo)
		' A null list acts as empty, and folders that do not exist are skipped.
		For Each item In dirs.EmptyIfNull
			If item.Exists Then
				For Each file In item.FindFilesTopDirectory(pattern)
					Yield file
				Next
			End If
		Next
	End Function

	<Extension>
	Public Iterator Function FindFilesTopDirectory(dir As DirectoryInfo, pattern As String) As IEnumerable(Of FileInfo)
		' A plain file name is checked directly instead of listing the folder, so at most one file
		' is yielded.
		If pattern.IsRelativeFileNameOk Then
			Dim tentative = dir.Combine(pattern)
			If tentative.Exists Then
				Yield tentative
			End If
		Else
			For Each item In dir.FindFiles(pattern, False)
				Yield item
			Next
		End If
	End Function

End Module
