' Extension methods over IDirectoryLocation that build file paths, list, copy and clear directory
' contents, read and write a per-directory config file, and climb the parent chain to find files,
' repository roots and git directories. Nearly every call hands off to members of the location
' itself (Combine, GetFiles, GetDirectories, ParentDirectory, ConfigFile), so the exact behavior
' depends on the concrete location type. FindOut, FindRoot and GitDirectory search the same way:
' they test the current directory, then move to ParentDirectory until it is Nothing. GetLocation
' and the Uri and String Combine overloads resolve paths and end in the single-path Combine, which
' calls CombineFile.
Imports System.DirectoryServices.AccountManagement
Imports System.IO
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports Sydadex.Sql

Public Module ExtensionesDeDirectoryLocation
  <Extension>
  Public Sub CreateIfNotExists(dirLocation As IDirectoryLocation)
    ' Exists is checked first so that Create only runs for a missing directory, and repeated calls
    ' do not call Create again.
    If Not dirLocation.Exists Then
      dirLocation.Create()
    End If
  End Sub

  <Extension>
  Public Sub Clean(dirLocation As IDirectoryLocation)
    ' Subdirectories are deleted first, then only the top-level files; the directory itself is
    ' kept.
    For Each _directory In dirLocation.GetDirectories
      _directory.Delete()
    Next

    For Each fileItem In GetFilesTopDirectory(dirLocation)
      fileItem.Delete()
    Next
  End Sub

  <Extension>
  Public Function Icon16(dirLocation As IDirectoryLocation) As Images16
    ' The null-conditional gives Nothing for a null location, which matches neither protocol, so a
    ' null location gets the plain folder icon.
    Dim customProtocol = dirLocation?.Localizator.ToUri.CustomProtocol
    If customProtocol = CustomProtocols.github Then
      Return Images16.GitHub

    ElseIf customProtocol = CustomProtocols.Amazon Then
      Return Images16.AmazonS3
    Else
      Return Images16.Folder
    End If
  End Function

  <Extension>
  Public Function Icon32(dirLocation As IDirectoryLocation) As Images32
    ' This is the same protocol-to-icon mapping as Icon16 at the larger size, so keep the two in
    ' step when a protocol is added.
    Dim customProtocol = dirLocation?.Localizator.ToUri.CustomProtocol
    If customProtocol = CustomProtocols.github Then
      Return Images32.GitHub
    ElseIf customProtocol = CustomProtocols.Amazon Then
      Return Images32.AmazonS3
    Else
      Return Images32.Folder
    End If
  End Function

  <Extension()>
  Public Sub WriteHeaderProperty(Of T)(dir As IDirectoryLocation, name As String, value As T)
    ' The config file is created before the write so the header write has a file to update; the
    ' read methods below have no such step.
    dir.ConfigFile.CreateIfNotExists()
    dir.ConfigFile.WriteHeaderProperty(name, value)
  End Sub
  <Extension()>
  Public Function ReadHeaderProperty(Of T)(dir As IDirectoryLocation, name As String) As T
    Return dir.ConfigFile.ReadHeaderProperty(Of T)(name)
  End Function

  <Extension()>
  Public Function TryReadHeaderProperty(Of T)(dir As IDirectoryLocation, name As String) As T
    ' The read is passed to [Try] with Nothing as the alternative value, while ReadHeaderProperty
    ' calls the config file directly.
    Return [Try](Function() dir.ReadHeaderProperty(Of T)(name), Nothing)
  End Function

  <Extension()>
  Public Sub SaveObject(Of T)(dir As IDirectoryLocation, item As T)
    dir.ConfigFile.SaveObject(Of T)(item)
  End Sub

  <Extension()>
  Public Function ReadObject(Of T)(dir As IDirectoryLocation) As T
    Dim configFile = dir.ConfigFile
    ' If the directory has no config file, a new T is built through GetType(T).Create(Nothing)
    ' instead of reading, so a directory that was never saved to still yields an instance.
    If configFile.Exists Then
      Return configFile.ReadObject(Of T)()
    Else
      Return CType(GetType(T).Create(Nothing), T)
    End If
  End Function

  <Extension()>
  Public Function BindingProperties(dir As IDirectoryLocation) As IBindingProperties
    ' The directory's config is read as BellaLinServerProperties, so this gets ReadObject's
    ' new-instance fallback when no config file exists.
    Return ReadObject(Of BellaLinServerProperties)(dir)
  End Function

  <Extension()>
  <DebuggerHidden>
  Public Function FindOut(dir As IDirectoryLocation, filename As String) As FileLocation
    ' Example: looking for "a.txt" from /r/x/y checks /r/x/y/a.txt, then /r/x/a.txt, then
    ' /r/a.txt, returns the first that exists, and returns Nothing once the directory with no
    ' parent has been checked.
    While dir IsNot Nothing
      Dim file = dir.Combine(filename)
      If file.Exists Then
        Return file
      End If
      dir = dir.ParentDirectory
    End While
    Return Nothing
  End Function

  <Extension()>
  Public Function GetFilesTopDirectory(dir As IDirectoryLocation) As IEnumerable(Of FileLocation)
    Return dir.GetFilesTopDirectory(FileExtensions.all)
  End Function

  <Extension()>
  Public Function GetFilesAllDirectories(dir As IDirectoryLocation) As IEnumerable(Of FileLocation)
    Return dir.GetFilesAllDirectories(FileExtensions.all)
  End Function

  <Extension()>
  Public Function TryGetFilesAllDirectories(dir As IDirectoryLocation, ext As FileExtensions) As IEnumerable(Of FileLocation)
    ' The extension patterns are joined with commas into one search string, for example "*.sql"
    ' and "*.ini" become "*.sql,*.ini"; apart from the [Try] wrapper this matches
    ' GetFilesAllDirectories.
    Return [Try](Function() dir.GetFiles(ext.Patterns.EmptyIfNull.Join(","), SearchOption.AllDirectories), Nothing)
  End Function

  <Extension()>
  <DebuggerHidden>
  Public Function GetFilesAllDirectories(dir As IDirectoryLocation, ext As FileExtensions) As IEnumerable(Of FileLocation)
    Return dir.GetFiles(ext.Patterns.EmptyIfNull.Join(","), SearchOption.AllDirectories)
  End Function

  <Extension()>
  Public Function GetFilesTopDirectory(dir As IDirectoryLocation, ext As FileExtensions) As IEnumerable(Of FileLocation)
    Return dir.GetFiles(ext.Patterns.EmptyIfNull.Join(","), SearchOption.TopDirectoryOnly)
  End Function

  <Extension()>
  Public Function Combine(dir As IDirectoryLocation, fileName As String, ext As FileExtensions) As FileLocation
    Dim defaultExtension = ext.DefaultExtension
    ' The default extension is appended unless the name already ends with it: with ".html",
    ' "report" becomes "report.html" and "report.html" stays as it is; String.EndsWith is
    ' case-sensitive here, so "REPORT.HTML" still gets ".html" added.
    Dim file = If(fileName.EndsWith(defaultExtension), fileName, fileName & defaultExtension)
    Return dir.Combine(file)
  End Function

  <Extension()>
  Public Function RelativePathOrNothing(dir As IDirectoryLocation, location As ILocation) As String
    ' This is a plain prefix test on the Localizator strings: with dir "/a/b" and location
    ' "/a/b/c.txt" the result is "c.txt". When the prefix does not match, the function ends
    ' without a Return and yields Nothing.
    If location.Localizator.StartsWith(dir.Localizator) Then
      Return location.Localizator.Substring(dir.Localizator.Length).TrimStartingSlash
    End If
  End Function

  <Extension()>
  Public Function GetAllDirectories(dir As IDirectoryLocation) As IEnumerable(Of IDirectoryLocation)
    Dim directories = dir.GetDirectories()
    ' The direct children come first, followed by each child's full subtree in turn; ToList runs
    ' the whole recursion once, at call time.
    Return directories.Concat(directories.SelectMany(Function(subdir) subdir.GetAllDirectories())).ToList()
  End Function
  <Extension()>
  Public Function GetNotIgnoredFiles(dir As IDirectoryLocation) As IEnumerable(Of FileLocation)
    ' GitIgnore(dir) decides which files are returned.
    Dim gitIgnore As New GitIgnore(dir)
    Return gitIgnore.GetFiles
  End Function

  <Extension()>
  Public Function GenerateAccessiblePath(dir As IDirectoryLocation) As AccessiblePath
    Return dir.GetAllPaths().ToAccessiblePath(False)
  End Function

  <Extension()>
  Public Function IsEmptyDirectory(dir As IDirectoryLocation) As Boolean
    ' Because And does not short-circuit, both the subdirectory count and the top-level file count
    ' are always computed.
    Return dir.GetDirectories.Count = 0 And dir.GetFilesTopDirectory.Count = 0
  End Function

  <Extension()>
  Public Function Contains(dir As IDirectoryLocation, location As ILocation) As Boolean
    ' This calls IsContained on location with the arguments in the other order.
    Return location.IsContained(dir)
  End Function

  <Extension()>
  Public Function IsTheSame(dir1 As IDirectoryLocation, dir2 As IDirectoryLocation) As Boolean
    ' This compares the Localizator strings with =, so two directories count as the same only if
    ' their Localizator text matches exactly.
    Return dir1.Localizator = dir2.Localizator
  End Function

  <Extension()>
  Public Sub CopyTo(source As IDirectoryLocation, target As IDirectoryLocation, Optional engine As EngineContext = Nothing)
    ' The target is created before the loop; each file keeps its path relative to source, which is
    ' recombined under target.
    target.CreateIfNotExists()
    Dim total As Integer = 0
    Dim dateStart As Date = Date.Now
    For Each file In source.GetFilesAllDirectories
      Dim relativePath = source.RelativePath(file)
      file.CopyToFile(target.Combine(relativePath))
      total += 1
      ' Progress is written every 10 files and once more at the end: with 25 files, messages show
      ' 10, 20 and then 25, each with the elapsed seconds formatted with N0.
      If total Mod 10 = 0 And engine IsNot Nothing Then
        engine.WriteText(String.Format(Language.Literals.CopiedParameterFilesParenthesesParameterS, total, dateStart.SecondsElapsed(2).ToString("N0")))
      End If
    Next
    If engine IsNot Nothing Then
      engine.WriteText(String.Format(Language.Literals.CopiedParameterFilesParenthesesParameterS, total, dateStart.SecondsElapsed(2).ToString("N0")))
    End If
  End Sub

  <Extension()>
  Public Sub DeleteAllContent(source As IDirectoryLocation)
    ' Files at every depth are deleted first, then the top-level subdirectories; source itself is
    ' kept.
    For Each fileItem In source.GetFilesAllDirectories()
      fileItem.Delete()
    Next
    For Each directoryItem In source.GetDirectories()
      directoryItem.Delete()
    Next
  End Sub

  <Extension()>
  Public Function GetLocation(root As IDirectoryLocation, path As String) As FileLocation
    If root Is Nothing Then NotExpectedException.AssertNotNullReference(root, "root")
    ' The path is URL-decoded and converted to web slashes before the checks. For example,
    ' "%2Fimg%2Fa.png" becomes "/img/a.png", which is single-rooted, so it recurses as "img/a.png"
    ' and is combined under root.
    path = ExtensionesDeString.UrlDecode(path).ToWebSlashes()
    If path.IsNullOrEmpty Then
      Return Nothing
    ElseIf path.IsPathRootedDouble Then
      'No se permite acceso a URL de tipo file... o algo es paths scss con @import
      Return Nothing
    ElseIf path.IsPathRootedSingle Then
      Return GetLocation(root, path.TrimStartingSlash)
    Else
      Return Combine(root, path)
    End If
  End Function

  <Extension>
  Public Function Combine(originalDirectory As IDirectoryLocation, relativeUrl As Uri, root As IDirectoryLocation) As FileLocation
    ' The Uri is URL-decoded as text, and a null Uri becomes Nothing, which the string overload
    ' then handles.
    Return Combine(originalDirectory, If(relativeUrl IsNot Nothing, ExtensionesDeString.UrlDecode(relativeUrl.ToString), Nothing), root)
  End Function

  <Extension>
  <DebuggerHidden>
  Friend Function Combine(originalDirectory As IDirectoryLocation, relativeUrl As String, root As IDirectoryLocation) As FileLocation
    ' Only relative URLs resolve. "/css/a.css" is relative from the root and goes under root,
    ' while "img/a.png" goes under originalDirectory; if the chosen base is Nothing, the result is
    ' Nothing.
    If Not relativeUrl.IsRelativePath Then Return Nothing
    If relativeUrl.IsRelativeFromRoot() Then
      Return If(root Is Nothing, Nothing, Combine(root, relativeUrl.TrimStartingSlash()))
    Else
      Return If(originalDirectory Is Nothing, Nothing, Combine(originalDirectory, relativeUrl.TrimStartingSlash()))
    End If
  End Function

  <Extension()>
  <DebuggerHidden>
  Public Function Combine(root As IDirectoryLocation, path As String) As FileLocation
    ' Every Combine overload in this module ends here, in CombineFile.
    Return root.CombineFile(path)
  End Function

  <Extension()>
  Public Function FindRoot(dir As IDirectoryLocation) As IDirectoryLocation
    ' For location types other than DirectoryInfoLocation, the top of the chain always counts as
    ' root, so Nothing comes back only for a null input or for a DirectoryInfoLocation chain with
    ' no marker file and no git directory.
    While dir IsNot Nothing
      If dir.IsRoot Then Return dir
      dir = dir.ParentDirectory
    End While
    Return Nothing
  End Function

  <Extension()>
  Public Function IsRoot(dir As IDirectoryLocation) As Boolean
    ' The marker files are checked first for any type. After that, a DirectoryInfoLocation is
    ' judged only by its git status and never reaches the no-parent rule. Or evaluates both
    ' lookups.
    If dir.Combine("Sydadex.etlproj").IfExists IsNot Nothing Or dir.Combine("site.config").IfExists IsNot Nothing Then
      'Un repositorio puede definirse por la existencia de
      '   Sydadex.etlproj definen proyectos de integración de datos de tipo .ini
      '   site.config definen proyectos de integración de datos de tipo .NET
      Return True
    ElseIf TypeOf dir Is DirectoryInfoLocation Then
      'Un repositorio es principalmente un directorio con un .git
      Return dir.Cast(Of DirectoryInfoLocation).Directory.IsGitDirectory
    ElseIf dir.ParentDirectory Is Nothing Then
      'Y también el que no tiene parent se puede definir como root
      Return True
    Else
      Return False
    End If
  End Function

  <Extension()>
  <DebuggerHidden>
  Public Function GitDirectory(dir As IDirectoryLocation) As IDirectoryLocation
    While dir IsNot Nothing
      If dir.IsGitDirectory Then
        ' For a DirectoryInfoLocation, a new location is built from its Directory's
        ' DiskDirectoryInfo; any other type is returned as it is.
        Dim directoryInfo = dir.TryCast(Of DirectoryInfoLocation)?.Directory
        Return If(directoryInfo IsNot Nothing, directoryInfo.DiskDirectoryInfo.ToDirectoryLocation, dir)
      End If
      dir = dir.ParentDirectory
    End While
    Return Nothing
  End Function

  <Extension()>
  Public Function IsBareGitDirectory(dir As IDirectoryLocation) As Boolean
    ' This tests for the bare repository layout: HEAD and config files plus objects and refs
    ' directories. AndAlso stops at the first one that is missing.
    Return dir.Exists AndAlso
        dir.Combine("HEAD").Exists AndAlso
        dir.Combine("config").Exists AndAlso
        dir.CombineDirectory("objects").Exists AndAlso
        dir.CombineDirectory("refs").Exists
  End Function

  <Extension()>
  Public Function IsGitDirectory(dir As IDirectoryLocation) As Boolean
    ' A directory matches if it has a .git subdirectory or is itself laid out like a bare
    ' repository.
    Return dir.CombineDirectory(".git").Exists OrElse dir.IsBareGitDirectory
  End Function

  <Extension()>
  Public Function ToGenericPathString(dir As IDirectoryLocation) As GenericPathString
    ' A null directory gives Nothing instead of a GenericPathString.
    If dir Is Nothing Then Return Nothing
    Return New GenericPathString(dir.Localizator)
  End Function

  <Extension()>
  Public Function GetJsonCacheLocation(cacheDirectory As IDirectoryLocation, path As String) As FileLocation
    If cacheDirectory Is Nothing Then Return Nothing
    ' Example: path "/api/users/" is trimmed to "api/users", giving
    ' cacheDirectory/api/users/index.json.
    Return cacheDirectory.
      CombineDirectory(path.TrimSlashes).
      Combine("index.json")
  End Function
End Module
