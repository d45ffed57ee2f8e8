Imports Sydadex.Sql

Public Module ExtensionesDeDirectoryInfo

    <Runtime.CompilerServices.Extension()>
    Public Function GetAllVisibleFiles(dir As IO.DirectoryInfo) As IEnumerable(Of IO.FileInfo)
        Return dir.GetAllVisibleFiles(FileExtensions.all)
    End Function

    Public Function GetContainedFiles(dir As IO.DirectoryInfo, files As IEnumerable(Of IO.FileInfo)) As IEnumerable(Of IO.FileInfo)
        ' Null entries are dropped before the containment test.
        Return files.SkipNulls.Where(
            Function(f As IO.FileInfo) dir.Contains(f))
    End Function

    ''' <summary>
    ''' Si el directorio existe, devuelve los archivos que contiene recursivamente salvo los invisibles y no lanza excepción
    ''' sino que devuelve un array vacío. Esta garantizado que el listado siempre esta en orden alfabético.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetAllVisibleFiles(dir As IO.DirectoryInfo, ext As FileExtensions) As IEnumerable(Of IO.FileInfo)
        Try
            ' ToList runs the listing inside the Try, so errors raised while walking the tree are
            ' caught here too. A lazy query would throw later, outside this Try, when the caller
            ' enumerates it.
            Return dir.GetAllFiles(ext) _
                .Where(Function(f As IO.FileInfo) Not f.Hidden) _
                .OrderBy(Function(f As IO.FileInfo) f.FullName) _
                .ToList
        Catch ex As Exception
            Return {}
        End Try
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetAllFiles(dir As IO.DirectoryInfo, Optional ext As FileExtensions = FileExtensions.all) As IEnumerable(Of IO.FileInfo)
        ' If the folder does not exist, the result is empty instead of an exception.
        Return (dir.IfExists?.GetFiles(ext.Pattern, IO.SearchOption.AllDirectories)).EmptyIfNull
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetAllDirectories(dir As IO.DirectoryInfo) As IEnumerable(Of IO.DirectoryInfo)
        Return (dir.IfExists?.GetDirectories("*", IO.SearchOption.AllDirectories)).EmptyIfNull
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub OpenInExplorer(di As IO.DirectoryInfo)
        ' Any failure, including a missing folder, is reported in a message box instead of being
        ' thrown.
        Try
            di.VerifyExistence
            Process.Start("explorer.exe", di.FullName)
        Catch ex As Exception
            UserInteraction.Box(ex)
        End Try

    End Sub

    ''' <summary>
    ''' IMPORTANTE: No NOS VALEN las funciones condicionales existentes porque no hay comprobación de si realmente es un directorio ,ni se puede hacer genérica para FileSystemInfo o así.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub EliminarDirectorioPidiendoConfirmación(dir As IO.DirectoryInfo)
        ' Refresh makes Exists reflect the disk now, not a cached earlier state.
        dir.Refresh()
        If dir.Exists Then
            Dim s As New Text.StringBuilder
            ' The path goes on its own line, above the confirmation text.
            s.Append(dir.FullName)
            s.AppendLine()
            s.AppendLine(Language.Literals.DeleteDirectoryConfirmation)
            If UserInteraction.Question(s.ToString) Then
                dir.EliminarDirectorioSinPreguntar
            End If
        End If
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Sub EliminarDirectorioSinPreguntar(dir As IO.DirectoryInfo)
        ' Failures are shown to the user and never thrown. The Refresh afterwards updates Exists
        ' so callers can check the result.
        Try
            dir.DeleteIfExists
        Catch ex As Exception
            UserInteraction.Box(ex)
        End Try
        dir.Refresh()
    End Sub

    Public Sub AssertIdenticalTo(dir1 As IO.DirectoryInfo, dir2 As IO.DirectoryInfo)
        If dir1.GetFiles.Count <> dir2.GetFiles.Count Then Throw New SydadexException(String.Format(Language.Literals.HasDiferentFilesCountDotParameterBetweenParentheses,
            dir1.FullName))
        If dir1.GetDirectories.Count <> dir2.GetDirectories.Count Then Throw New SydadexException(String.Format(Language.Literals.HasDiferentSubfoldersCountDotParameterBetweenParentheses,
            dir1.FullName))
        For Each f As IO.FileInfo In dir1.GetFiles
            Dim f2 As IO.FileInfo = dir2.Combine(f.Name)
            If Not f2.Exists Then Throw New SydadexException(Language.Literals.FileNotExistsColon & " " & f2.FullName)
            If f.Md5Hash <> f2.Md5Hash Then Throw New SydadexException(String.Format(Language.Literals.FileNotEqualParameterExceptionMessage,
                f.FullName))
        Next
        For Each sub1 As IO.DirectoryInfo In dir1.GetDirectories
            Dim sub2 As IO.DirectoryInfo = dir2.CombineDirectory(sub1.Name)
            If Not sub2.Exists Then Throw New SydadexException(Language.Literals.DirectoryNotFoundExceptionMessage & " " & sub2.FullName)
            AssertIdenticalTo(sub2, sub1)
        Next
    End Sub

    ''' <summary>
    ''' Si el archivo existe en el directorio ó uno de sus padres lo devuelve, sino devuelve nada.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function FindOut(dir As IO.DirectoryInfo, filename As String) As IO.FileInfo
        ' The nearest folder wins. The search goes up to the root and returns Nothing if no folder
        ' has the file.
        Do Until dir Is Nothing
            Dim p As IO.FileInfo = dir.Combine(filename)
            If p.Exists Then Return p
            dir = dir.Parent
        Loop
        Return Nothing
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function TraversalRelativePath(carpeta As IO.DirectoryInfo, fichero As IO.FileInfo) As String
        Return TraversalRelativePath(carpeta, fichero.Directory) & fichero.Name
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function TraversalRelativePath(carpeta As IO.DirectoryInfo, subcarpeta As IO.DirectoryInfo) As String
        ' Each step up to a parent adds one "..\". For example, from C:\a\b to C:\a\c\d this gives
        ' "..\c\d\", as long as C:\a contains C:\a\c\d.
        Dim nivelesAbajo As String = String.Empty
        Do Until carpeta Is Nothing OrElse carpeta.Contains(subcarpeta)
            carpeta = carpeta.Parent
            nivelesAbajo = "..\" & nivelesAbajo
        Loop
        ' If no ancestor contains the subfolder, as with a different drive, the absolute path is
        ' returned with one trailing backslash.
        If carpeta Is Nothing Then
            Return subcarpeta.FullName.TrimFinalSlash & "\"
        Else
            If carpeta.EsIgualA(subcarpeta) Then
                ' If the ancestor is the subfolder itself, only the "..\" prefix is returned. This
                ' is empty when both folders are the same.
                Return nivelesAbajo
            Else
                Dim a As String = carpeta.FullName.TrimFinalSlash
                ' The +1 skips the separator after the ancestor path. For a drive root, "C:\"
                ' trims to "C:", which has length 2, so the cut starts at index 3.
                Dim b As String = subcarpeta.FullName.Substring(a.Length + 1)
                Return nivelesAbajo & b.TrimFinalSlash & "\"
            End If
        End If
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetFilesTopDirectory(carpeta As IO.DirectoryInfo, pattern As String) As IEnumerable(Of IO.FileInfo)
        ' Null or missing folders give an empty list instead of an exception.
        If carpeta IsNot Nothing AndAlso carpeta.ExistsNow Then Return carpeta.GetFiles(pattern, IO.SearchOption.TopDirectoryOnly) Else Return {}
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetFilesAllDirectories(carpeta As IO.DirectoryInfo, Optional pattern As String = "*.*") As IEnumerable(Of IO.FileInfo)
        carpeta?.Refresh()
        If carpeta IsNot Nothing AndAlso carpeta.Exists Then Return carpeta.GetFiles(pattern, IO.SearchOption.AllDirectories) Else Return {}
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetFilesAllDirectories(carpeta As IO.DirectoryInfo, ext As FileExtensions) As IEnumerable(Of IO.FileInfo)
        Return carpeta.GetFilesAllDirectories(ext.Pattern)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetFilesAllDirectories(carpeta As IO.DirectoryInfo, extensions As FileExtensions()) As IEnumerable(Of IO.FileInfo)
        ' A file that matches several extensions appears once for each match. Results are grouped
        ' in the order of the array, and a null array gives an empty list.
        Dim output As New List(Of IO.FileInfo)
        For Each e As FileExtensions In extensions.EmptyIfNull
            output.AddRange(carpeta.GetFilesAllDirectories(e))
        Next
        Return output
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function FindAvailableFileName(directory As IO.DirectoryInfo, fileName As String, extension As FileExtensions) As IO.FileInfo
        Return directory.FindAvailableFileName(fileName, extension.ToString)
    End Function

    ''' <summary>
    ''' Partimos de que el archivo no existe y devolvemos un archivo para poder escribir con ese nombre en el directorio.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function FindAvailableFileName(directory As IO.DirectoryInfo, fileName As String, extension As String) As IO.FileInfo
        ' The leading dot is trimmed, so both ".csv" and "csv" give "*.csv" and "name.csv".
        extension = extension.TrimStart("."c)
        Dim files As IEnumerable(Of IO.FileInfo) = directory.GetFilesTopDirectory($"*.{extension}")
        Dim patern As String = $"{fileName} ({{0}})"
        ' Candidate names follow the pattern, for example "report (2)" for fileName "report". Only
        ' top-level files with the same extension are compared.
        Dim name As String = files.NextAvaliableName(Function(f) f.NameWithoutExtension, fileName, patern)
        Return directory.Combine($"{name}.{extension}")
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function Combine(dir As IO.DirectoryInfo, nombre As String, ext As FileExtensions) As IO.FileInfo
        Return dir.Combine((nombre & ext.DefaultExtension))
    End Function

    ''' <summary>
    ''' NO COMPRUEBA SI ES DIRECTORY
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IsEmpty(dir As IO.DirectoryInfo) As Boolean
        ' Files are counted at every level, but folders only at the top level.
        Return (dir.GetFilesAllDirectories("*").Count = 0 And dir.GetDirectories.Count = 0)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function DeleteEmptyDirectories(dir As IO.DirectoryInfo) As Integer
        ' Subfolders are handled first, so a parent that held only empty folders becomes empty and
        ' is removed as well. The root itself is deleted if it ends up empty. The return value
        ' counts every deleted folder.
        Dim n As Integer = 0
        For Each subdir As IO.DirectoryInfo In dir.GetDirectories
            n += subdir.DeleteEmptyDirectories()
        Next
        If dir.IsEmptyDirectory Then
            dir.Delete()
            n += 1
        End If
        Return n
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function IsEmptyDirectory(dir As IO.DirectoryInfo) As Boolean
        ' Refresh is needed because DirectoryInfo caches its state, and a child folder may just
        ' have been deleted.
        dir.Refresh()
        Return (dir.GetDirectories.Count = 0 And dir.GetFiles.Count = 0)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub EmptyDirectory(dir As IO.DirectoryInfo)
        For Each i As IO.FileInfo In dir.GetFiles
            i.Delete()
        Next
        For Each j As IO.DirectoryInfo In dir.GetDirectories
            dir = j
            dir.DeleteIfExists()
        Next
    End Sub

    ''' <summary>
    ''' Le introduzco el directorio base y me devuelve el directorio del mes actual dentro de esta máquina.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function MonthlyDirectory(dir As IO.DirectoryInfo) As IO.DirectoryInfo
        ' The name combines the computer name and the current month, so each machine gets one
        ' folder per month.
        Dim output As IO.DirectoryInfo = dir?.CombineDirectory($"{Device.ComputerName} {Today.ToYYYYMM}")
        output.CreateIfNotExists()
        Return output
    End Function

    ''' <summary>
    ''' Combina un directorio y un nombre de archivo compuesto por fecha yyyy-MM-dd hh-mm-ss
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IsoDateFile(dir As IO.DirectoryInfo) As IO.FileInfo
        Dim n As String = $"{Now.IsoDateForFilename}.txt"
        ' The last name given out is kept in the module. A second call within the same timestamp
        ' waits and tries again, so consecutive calls in this process never return the same name.
        ' The disk is not checked.
        If n = _IsoDateFile Then
            Threading.Thread.Sleep(100) '100 milisegundos es mas que suficiente para que cambie el nombre del mismo.
            Return IsoDateFile(dir)
        Else
            _IsoDateFile = n
            Return dir.Combine(n)
        End If
    End Function
    Private _IsoDateFile As String = ""

    <Runtime.CompilerServices.Extension()>
    Public Function ToDirectoryLocation(dir As IO.DirectoryInfo) As DirectoryInfoLocation
        Return New DirectoryInfoLocation(dir)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function CreateTempDirectory(dir As IO.DirectoryInfo) As IO.DirectoryInfo
        ' The folder is created immediately under a random 12-character name.
        Dim nombre As String = "temp-" & CreateGuid(12)
        Return dir.CombineExistingDirectory(nombre)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function GetTempFile(dir As IO.DirectoryInfo, extension As String) As IO.FileInfo
        Dim output As IO.FileInfo = Nothing
        Dim i As Integer = 0
        Do
            output = dir.Combine($"{CreateGuid(8)}.{extension.TrimStart("."c)}")
            If output.Exists Then
                output = Nothing
                ' i is checked before it is incremented, so up to 12 random names are tried before
                ' this exception is thrown.
                If i > 10 Then Throw New SydadexException(Language.Literals.CouldNotFindInexistentTempFile)
            End If
            i += 1
        Loop While output Is Nothing
        Return output
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub CopyOverwrittingTo(source As IO.DirectoryInfo, target As IO.DirectoryInfo)
        If Not source.Exists Then Throw New IO.DirectoryNotFoundException(source.FullName)
        target.CreateIfNotExists
        ' Files are copied before subfolders are handled. Files already in the target that are
        ' missing from the source are left in place.
        For Each f As IO.FileInfo In source.GetFiles.ToList
            Dim f2 As IO.FileInfo = target.Combine(f.Name)
            f.CopyOverwrittingTo(f2)
        Next
        For Each dir As IO.DirectoryInfo In source.GetDirectories.ToList
            Dim dim2 As IO.DirectoryInfo = target.CombineDirectory(dir.Name)
            dir.CopyOverwrittingTo(dim2)
        Next
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function UpdateInfo(appDir As IO.DirectoryInfo) As UpdateInfo
        ' The update file has no extension. When it is absent, the result is Nothing.
        Dim f As IO.FileInfo = appDir.Combine("UPDATES")
        If f.Exists Then
            Return f.TrySydadexDeserialize(Of UpdateInfo)()
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Todo lo que hace es pasar el archivo siempre que exista por delete. Pongo esta función para ver en qué productos directamente no tengo que usar el exists a la salida.
    ''' Imprime el nombre de cada archivo borrado.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub DeleteAll(files As IEnumerable(Of IO.FileInfo))
        ' ToList takes a snapshot, so deleting files cannot disturb a lazy source. The name is
        ' printed even when the file is already gone.
        For Each file As IO.FileInfo In files.ToList
            ConsoleOutput.WriteLineYellow(file.Name)
            If file.ExistsNow Then file.Delete()
        Next
    End Sub

    <Runtime.CompilerServices.Extension()>
    Public Function Exclude(files As IEnumerable(Of IO.FileInfo), fileToExclude As IO.FileInfo) As IEnumerable(Of IO.FileInfo)
        Return files.Where(Function(f As IO.FileInfo) Not f.IsSameFile(fileToExclude))
    End Function

    ''' <summary>
    ''' Devuelve un listado sin repeticiones. El orden del item que se va repitiendo, sería el correspondiente al que está entrado primero en el listado.
    ''' Una utilidad posible de esto sería para usarlo con la función que quita repetidos y así quitar subdirectorios de directorios padre que al estar recursivos disparan en
    ''' cuanto se eliminen los archivos del padre desaparecen de la lista de los archivos del hijo y no da error al borrarlos.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function DistinctDirectories(dirs As IEnumerable(Of IO.DirectoryInfo)) As IEnumerable(Of IO.DirectoryInfo)
        Dim output As New List(Of IO.DirectoryInfo)
        For Each d As IO.DirectoryInfo In dirs
            ' output never holds two matching entries, so SingleOrDefault finds at most one. The
            ' first occurrence wins and keeps its position.
            If output.Where(Function(d2 As IO.DirectoryInfo) d2.IsSameFile(d)).SingleOrDefault Is Nothing Then output.Add(d)
        Next
        Return output
    End Function

    ''' <summary>
    ''' Intenta convertir un directorio a {i.MAYOR}.{i.MENOR}.{i.BUILD}, sino puede devuelve null. También puede ser 
    ''' de esta forma 3.0.1.9
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function TryToVersion(dir As IO.DirectoryInfo) As Version
        Return dir.Name.TryToVersion
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function LastVersion(dir As IO.DirectoryInfo) As Version
        If dir Is Nothing OrElse Not dir.Exists Then
            Return Nothing
        Else
            ' Subfolder names that do not parse as versions are ignored. Version compares
            ' numerically, so 3.10 ranks above 3.9.
            Return dir.GetDirectories.
                Select(Function(d As IO.DirectoryInfo) TryToVersion(d)).
                SkipNulls.
                MaxOrDefault
        End If
    End Function

    ''' <summary>
    ''' Devuelve el mismo directorio o bien nada.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IfExists(dir As IO.DirectoryInfo) As IO.DirectoryInfo
        ' ExistsNow is used here, unlike the file overload.
        If dir.ExistsNow Then Return dir Else Return Nothing
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function IfExists(dir As IDirectoryLocation) As IDirectoryLocation
        If dir IsNot Nothing AndAlso dir.Exists Then Return dir Else Return Nothing
    End Function

    ''' <summary>
    ''' Devuelve el mismo archivo o bien nada
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function IfExists([file] As IO.FileInfo) As IO.FileInfo
        ' This reads the cached Exists of FileInfo. Call Refresh first if the file may have
        ' changed since it was created.
        If [file].Exists Then Return [file] Else Return Nothing
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Sub TryDelete(dir As IO.DirectoryInfo)
        [Try](Sub() dir.DeleteIfExists())
    End Sub

    ''' <summary>
    ''' Busca archivos que cumplan el patrón en todos los niveles. Si intenta buscar en un directorio con archivos ocultos casca, pero si intentas buscar algún archivo
    ''' oculto en un documento no oculto el ocultarlo hace que no salga en el listado, realmente para el objetivo este que es escanear dll's me viene bien.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function FindFilesInVisibleDirectories(dir As IO.DirectoryInfo, pattern As String) As List(Of IO.FileInfo)
        Dim output As New List(Of IO.FileInfo)
        For Each dir In dir.AllVisibleDirectories
            output.AddRange(dir.FindFilesTopDirectory(pattern))
        Next
        Return output
    End Function

    ''' <summary>
    ''' Dir viene entre todos los archivos, la estructura en árbol del resultado vendrá a partir de dir.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Sub ZipInto(dir As IO.DirectoryInfo, zipFile As IO.FileInfo)
        ' Entries are relative to dir, and dir itself is not an entry. An existing zipFile makes
        ' CreateFromDirectory throw.
        IO.Compression.ZipFile.CreateFromDirectory(dir.FullName, zipFile.FullName)
    End Sub

    ''' <summary>
    ''' Función muy potente en la que puedes escoger directorios a un nivel intermedio. Muy
    ''' interesante por ejemplo para leer los versiones de los exe de los clientes.
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function GetDirectoriesAtLevel(root As IO.DirectoryInfo, level As Integer) As IEnumerable(Of IO.DirectoryInfo)
        ' Level 0 is the root itself, 1 means its direct subfolders, and 2 means their subfolders.
        If level = 0 Then
            Return {root}
        Else
            Return root.GetDirectories.SelectMany(Function(d As IO.DirectoryInfo) d.GetDirectoriesAtLevel(level - 1))
        End If
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function NameWithoutExtension(root As IO.DirectoryInfo) As String
        Return root.Name.NameWithoutExtension
    End Function

    ''' <summary>
    ''' Es redundante a propósito
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function NameWithoutExtension(url As Uri) As String
        Return url.ToString.NameWithoutExtension
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function NameWithoutExtension(path As String) As String
        Dim fileOrDirectoryName As String = path.SplitSlashes.Last
        If fileOrDirectoryName.Contains(".") Then
            ' Only the last dot-separated part is dropped. "archive.tar.gz" gives "archive.tar",
            ' and ".gitignore" gives an empty string.
            Return fileOrDirectoryName.Split(".").AllButLast.Join(".")
        Else
            Return fileOrDirectoryName
        End If
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function ProjectConfig(dir As IO.FileSystemInfo) As ProjectConfig
        Dim gitDir As IO.DirectoryInfo = dir.FileSystemDirectory.GitDirectory
        ' A path with no git directory gives Nothing and no ProjectConfig.
        If gitDir Is Nothing Then Return Nothing
        Return New ProjectConfig(gitDir)
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function SizeKb(dir As IO.DirectoryInfo) As Long
        Dim files As IEnumerable(Of IO.FileInfo) = GetAllFiles(dir)
        ' The sum is divided as a Double, and CLng rounds to the nearest even number. So 1536
        ' bytes gives 2, 2560 bytes gives 2, and a missing or empty folder gives 0.
        Return CLng(files.Select(Function(f As IO.FileInfo) f.Length).Sum / 1024)
    End Function

    ''' <summary>
    ''' Devuelve el archivo con el que identifico un proyecto como tal, sin comprobar si existe
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Function EtlProjectFile(dir As IO.DirectoryInfo) As IO.FileInfo
        ' Null in gives null out, so IsEtlProjectDirectory can chain on it.
        If dir Is Nothing Then Return Nothing
        Return dir.Combine("Sydadex.etlproj")
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Function IsEtlProjectDirectory(dir As IO.DirectoryInfo) As Boolean
        Return dir IsNot Nothing AndAlso dir.EtlProjectFile.Exists
    End Function

    ''' <summary>
    ''' Devuelve el conjunto de TODOS los archivos visibles o archivos ocultos que NO estén en uno de los directorios
    ''' ocultos recorriendo todos los niveles de la estructura
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Iterator Function EnumerateProjectFiles(folder As IO.DirectoryInfo, includeHidden As Boolean, excluded As IEnumerable(Of IO.DirectoryInfo)) As IEnumerable(Of IO.FileInfo)
        ' AttributesToSkip None also lists hidden and system entries. Here, hiding is decided only
        ' by a leading dot in the name. IgnoreInaccessible skips folders that cannot be read
        ' instead of throwing.
        Dim o As New IO.EnumerationOptions() With {.IgnoreInaccessible = True, .AttributesToSkip = IO.FileAttributes.None}
        For Each child In folder.EnumerateFileSystemInfos("*", o)
            If Not includeHidden AndAlso child.Name.StartsWith("."c) Then Continue For
            If TypeOf child Is IO.DirectoryInfo Then
                Dim dir As IO.DirectoryInfo = CType(child, IO.DirectoryInfo)
                ' Excluded folders are never entered, so their whole subtree is left out. The
                ' excluded list is enumerated again for every folder.
                If excluded.Any(Function(d As IO.DirectoryInfo) d.EsIgualA(dir)) Then Continue For
                For Each f In dir.EnumerateProjectFiles(includeHidden, excluded)
                    Yield f
                Next
            Else
                Yield CType(child, IO.FileInfo)
            End If
        Next
    End Function

    ''' <summary>
    ''' Iterador, así recorreremos la lista según cada caso
    ''' </summary>
    <Runtime.CompilerServices.Extension()>
    Public Iterator Function AllParents(carpeta As IO.DirectoryInfo) As IEnumerable(Of IO.DirectoryInfo)
        ' Ancestors are yielded first and carpeta last. For example, C:\a\b gives C:\, then C:\a,
        ' then C:\a\b.
        If carpeta.Parent IsNot Nothing Then
            For Each c As IO.DirectoryInfo In AllParents(carpeta.Parent)
                Yield c
            Next
        End If
        Yield carpeta
    End Function

    <Runtime.CompilerServices.Extension()>
    Public Iterator Function AllVisiblefiles(dir As IO.DirectoryInfo) As IEnumerable(Of IO.FileInfo)
        For Each i As IO.FileInfo In dir.GetFiles
            If Not i.Hidden Then Yield i
        Next
        For Each j As IO.DirectoryInfo In dir.GetDirectories()
            ' A hidden folder is skipped with everything under it, even files that are visible.
            If Not j.Hidden Then
                For Each k As IO.FileInfo In j.AllVisiblefiles
                    Yield k
                Next
            End If
        Next
    End Function

End Module
