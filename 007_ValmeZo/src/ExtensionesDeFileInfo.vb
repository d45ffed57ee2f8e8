' Extension methods, mostly on FileInfo but also on Uri, DirectoryInfo, FileLocation, strings and
' byte arrays. They create, copy, delete and launch files and URLs, write text and streams, unpack
' zip and NuGet packages, edit YAML headers, handle encrypted content, and build HTTP bodies and
' markdown mail. Writes work with an in-process lock map: LockFile keeps one read-only FileStream
' per full path, and GuardarFicheroDeTexto and WriteStream release that stream before writing and
' take it again afterwards. Two module-level caches, keyed by file, hold plain-text HTTP bodies
' and YAML-free content. The user-facing operations catch exceptions and show them through
' UserInteraction.Box, while the Verify, Create and Extract helpers throw.
Imports System.Collections.Concurrent
Imports System.IO
Imports System.IO.Compression
Imports System.Net.Mail
Imports System.Net.Http
Imports System.Text
Imports System.Xml.Linq

Imports Sydadex.Sql
Imports Sydadex.Sql.MimeType
Imports ValmeZo.Language

Public Module ExtensionesDeFileInfo

    ''' <summary>
    ''' Holds the grouped ImageFiles value followed by the individual image formats, so a test
    ''' against this set matches either the group or a specific format.
    ''' </summary>
    Public ReadOnly ImageFileExtensions As IEnumerable(Of FileExtensions) = {FileExtensions.ImageFiles,
                                                                             FileExtensions.png,
                                                                             FileExtensions.jpeg,
                                                                             FileExtensions.bmp,
                                                                             FileExtensions.tiff,
                                                                             FileExtensions.emf,
                                                                             FileExtensions.gif}

    ''' <summary>
    ''' No suficiente con el el FileStream, porque el archivo llega
    ''' siendo solo leible, Hay que bloquearlo escribiendo.
    ''' </summary>
    Private LockedFiles As New ConcurrentDictionary(Of String, FileStream)

    ''' <summary>
    ''' Cache of request bodies for plain-text files, filled by ToHttpContent through GetOrAdd so a
    ''' file's text is computed once per key.
    ''' </summary>
    Private DicHttpContent As New FileContentDictionary(Of String)
    ''' <summary>
    ''' Cache of header-stripped content, filled by ReadContentWithoutYaml; WriteYamlHeader reads
    ''' the body from here, and so do AddYamlValue and RemoveYamlValue through it.
    ''' </summary>
    Private DicReadContentWithoutYaml As New FileContentDictionary(Of String)

    ''' <summary>
    ''' Lanza una excepcion si ya existe.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function CreateFile(fi As FileInfo) As FileInfo
        ' ExistsNow is checked instead of the cached Exists property, so a file created after this
        ' FileInfo was built still triggers the exception.
        If fi.ExistsNow Then Throw New NotExpectedException("El fichero ya existe.")
        ' The parent folder is created first so that the file creation cannot fail on a missing
        ' directory.
        fi.Directory.CreateIfNotExists()
        Return fi.CreateIfNotExists
    End Function

    ''' <summary>
    ''' Borra si existe. Crea el directorio. Copia el contenido.
    ''' Retorna siempre 'target'.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function CopyToFile(ByVal fichero As FileInfo, target As FileInfo) As FileInfo
        ' Folder creation and deletion come before the copy because FileInfo.CopyTo(String)
        ' without an overwrite flag throws when the target exists.
        target.Directory.CreateIfNotExists()
        target.DeleteIfExists()
        ' The result is the FileInfo that the copy returns for the target path.
        CopyToFile = fichero.CopyTo(target.ToString)
        ' Refresh makes target's cached properties, such as Exists and Length, describe the
        ' freshly copied file.
        target.Refresh()
    End Function

    ''' <summary>
    ''' Opens Windows Explorer on the file with the file highlighted, or on its folder when only the
    ''' folder exists. Failures are shown to the user instead of being thrown.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub OpenInExplorer(ByVal fi As FileInfo)

        ' Uses the cached Exists value. A missing file in an existing folder opens the folder
        ' instead. A missing file in a missing folder falls to the Else branch, where
        ' VerifyExistence throws and the message box reports it.
        If Not fi.Exists AndAlso fi.Directory.Exists() Then
            fi.Directory.OpenInExplorer()
        Else
            Try
                fi.VerifyExistence
                ' The "/select," switch makes Explorer open the containing folder with this file
                ' selected.
                Process.Start("explorer.exe", String.Format("/select, {0}", fi.FullName))
            Catch ex As Exception
                UserInteraction.Box(ex)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Asks the user before deleting; a "no" answer, or a file that no longer exists, leaves
    ''' everything untouched.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub EliminarArchivoPidiendoConfirmacion(ByVal fi As FileInfo)
        ' Refresh is needed because FileInfo caches Exists from its first query, and the file may
        ' have been deleted or created since then.
        fi.Refresh()
        If fi.Exists() Then
            ' The prompt shows the full path on the first line and the localized confirmation text
            ' under it.
            Dim sb As New StringBuilder
            sb.Append(fi.FullName)
            sb.AppendLine()
            sb.AppendLine(Literals.DeleteFileConfirmation)

            If UserInteraction.Question(sb.ToString) Then
                EliminarArchivoSinPreguntar(fi)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes without prompting; a delete failure, such as a file in use, is shown to the user and
    ''' not rethrown.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub EliminarArchivoSinPreguntar(ByVal fi As FileInfo)

        fi.Refresh()

        If fi.Exists() Then
            Try
                fi.Delete()
            Catch ex As Exception
                UserInteraction.Box(ex)
            End Try
            ' The second Refresh lets callers that keep this FileInfo see Exists as False after a
            ' successful delete.
            Call fi.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns Nothing for any URI that is not a file URI, such as http, instead of throwing.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToFileInfo(uri As Uri) As FileInfo
        If Not uri.IsFileScheme Then Return Nothing
        ' AbsolutePath keeps percent escapes such as %20 for spaces, so it is decoded before the
        ' path is built.
        Return uri.AbsolutePath.UrlDecode.ToFileInfo
    End Function

    ''' <summary>
    ''' Cambia el nombre de un archivo y retorna el archivo ya renombrado.
    ''' </summary>
    ''' <param name="file">Archivo que se va a renombrar</param>
    ''' <param name="name">Nuevo nombre para el archivo</param>
    <Runtime.CompilerServices.Extension>
    Public Function RenameFile(file As FileInfo, name As String) As FileInfo
        ' A fresh FileInfo is built for the move, so the caller's instance keeps pointing at the
        ' old path; use the returned value afterwards.
        Dim original As FileInfo = file.Directory.Combine(file.Name)
        Dim destino As FileInfo = file.Directory.Combine(name)
        ' MoveTo throws if a file with the new name already exists in the same folder.
        original.MoveTo(destino.FullName)
        RenameFile = destino
    End Function

    ''' <summary>
    ''' Writes text while respecting the in-process lock map.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub GuardarFicheroDeTexto(ByVal FileInfo As FileInfo, ByVal texto As String)

        ' A file locked through LockFile has a read stream open that denies other writers, this
        ' process included, so the lock is released for the write and taken again after it. If
        ' WriteText throws, LockFile is not reached and the file stays unlocked.
        If FileInfo.IsLockedBySydadex() Then
            FileInfo.UnLockFile()
            FileInfo.WriteText(texto)
            FileInfo.LockFile()
        Else
            FileInfo.WriteText(texto)
        End If

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub TryWriteText(file As FileInfo, content As String)

        ' The write runs through CoreModule.Try rather than a local Try block, so no exception
        ' object comes back to the caller here.
        CoreModule.[Try](Sub() file.WriteText(content))

    End Sub

    ''' <summary>
    ''' Same as GuardarFicheroDeTexto, but errors are shown to the user instead of being propagated.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub TryGuardarFicheroDeTexto(ByVal FileInfo As FileInfo, ByVal texto As String)

        Try

            GuardarFicheroDeTexto(FileInfo, texto)

        Catch ex As Exception
            UserInteraction.Box(ex)
        Finally
            ' The Refresh in Finally updates the cached properties whether the write succeeded or
            ' failed.
            FileInfo.Refresh()
        End Try

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub ProcessStart(path As String)

        Try

            'Support for AbsoluteUri dependece of System.Uri
            Dim url As Uri = path.TryToAbsoluteUri
            Dim fi = path.TryToFileInfo

            ' An absolute URI is tried first, so http, file and custom-protocol addresses go
            ' through Start(Uri). Strings that are not absolute URIs but parse as file paths go to
            ' Start(FileInfo). Anything else is handed directly to Process.Start.
            If url IsNot Nothing AndAlso url.IsAbsoluteUri Then
                Start(url)
            ElseIf fi IsNot Nothing Then
                Start(fi)
            Else
                Process.Start(path)
            End If

        Catch ex As Exception
            ' Any failure is reported with the path in the message; the exception itself is
            ' neither shown nor rethrown.
            UserInteraction.Box(String.Format(Literals.CouldNotAccessToRouteParameterBetweenQuotes, path))
        End Try

    End Sub

    ''' <summary>
    ''' Ejecuta un archivo indicado por ruta, mediante el cmd
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub CmdStart(fileInfo As FileInfo, Optional arguments As String = Nothing)

        Try
            ' The cmd "/c" switch runs the file and then closes the console. Arguments follow
            ' after a space; a Nothing argument leaves only a trailing space, because VB
            ' concatenation treats Nothing as an empty string.
            Process.Start("cmd.exe", "/c " & fileInfo.FullName.EntrecomillaDoble & " " & arguments)
        Catch ex As Exception
            UserInteraction.Box(Literals.UnexpectedError, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Delegates to ProcessStart with the location's Localizator string, so URIs and file paths
    ''' follow the same dispatch.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub Start(fileLocation As FileLocation)
        ProcessStart(fileLocation.Localizator)
    End Sub

    ''' <summary>
    ''' Writes a stream to the file with the same unlock, write and relock sequence as
    ''' GuardarFicheroDeTexto.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub WriteStream(ByVal file As FileInfo, ByVal contentStream As Stream)

        If file.IsLockedBySydadex() Then
            file.UnLockFile()
            InternalWriteStream(file, contentStream)
            file.LockFile()
        Else
            InternalWriteStream(file, contentStream)
        End If

        ' Refresh makes Length and Exists reflect the written content.
        file.Refresh()

    End Sub

    <Runtime.CompilerServices.Extension>
    Private Sub InternalWriteStream(file As FileInfo, contentStream As Stream)
        ' StreamForWriting opens with FileMode.Create, so an existing file is truncated and
        ' replaced. The content stream is copied from its current position and is not disposed
        ' here.
        Using stream As Stream = file.StreamForWriting
            contentStream.CopyTo(stream)
        End Using
    End Sub

    ''' <summary>
    ''' No cierra el stream
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub WriteBinaryStream(file As FileInfo, stream As Stream)
        ' The reader wraps the same stream that WriteStream consumes; the Using block disposes the
        ' reader once the copy finishes.
        Dim contentReader As New BinaryReader(stream)
        Using contentReader
            WriteStream(file, stream)
        End Using
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub WriteBytes(file As FileInfo, bytes As Byte())
        ' The new MemoryStream starts at position 0, so all bytes are written; an empty array
        ' produces an empty file.
        file.WriteStream(New MemoryStream(bytes))
    End Sub

    ''' <summary>
    ''' Holds a read-only stream with FileShare.Read, so other handles can read the file but cannot
    ''' open it for writing while the lock lasts.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub LockFile(ByVal f As FileInfo)
        ' An already locked path is left as it is, so at most one stream is stored per full path.
        If f.IsLockedBySydadex Then Exit Sub
        ' FileMode.Open throws FileNotFoundException when the file does not exist, and nothing is
        ' added to the map in that case.
        LockedFiles(f.FullName) = New FileStream(f.FullName, FileMode.Open, FileAccess.Read, FileShare.Read)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function IsLockedBySydadex(ByVal f As FileInfo) As Boolean
        ' Reports only locks taken by LockFile in this process, keyed by full path; locks held by
        ' other processes are not seen here.
        Return LockedFiles.ContainsKey(f.FullName)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub UnLockFile(ByVal f As FileInfo)
        ' Only a recorded stream is closed. Closing before removal releases the OS handle so the
        ' next writer can open the file.
        Dim stream As FileStream = LockedFiles.GetIfExists(f.FullName)

        If stream IsNot Nothing Then
            stream.Close()
            LockedFiles.TryRemove(f.FullName, Nothing)
        End If

    End Sub

    ''' <summary>
    ''' Utiliza las propiedades FileAccess.ReadWrite y FileShare.None
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsFileLockedToWrite(file As FileInfo) As Boolean

        ' Arrive at this point if the file's directory exists, 
        ' so now check to see if the file itself exists.
        If file.ExistsNow Then

            Dim stream As FileStream = Nothing

            Try

                ' Asks for read-write access with no sharing; any other open handle, including a
                ' lock from LockFile, causes an IOException for the sharing violation.
                stream = file.Open(FileMode.Open, FileAccess.ReadWrite, FileShare.None)

            Catch ex As IOException

                ' An IOException is read as "locked"; other exceptions, such as
                ' UnauthorizedAccessException, are not caught and reach the caller. A file that
                ' does not exist reports False.
                Return True

            Finally

                ' The stream is opened only as a probe, so it is closed at once when the open
                ' succeeded.
                If stream IsNot Nothing Then stream.Close()

            End Try
        End If

        ' The file is not in use (locked).
        Return False

    End Function

    ''' <summary>
    ''' Probes with read access and no sharing, so any other open handle on the file, whether
    ''' reading or writing, makes it report True; a missing file reports False.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsFileLockedToRead(file As FileInfo) As Boolean

        ' Arrive at this point if the file's directory exists, 
        ' so now check to see if the file itself exists.
        If file.ExistsNow Then

            Dim stream As FileStream = Nothing

            Try

                stream = file.Open(FileMode.Open, FileAccess.Read, FileShare.None)

            Catch ex As IOException

                Return True

            Finally

                If stream IsNot Nothing Then stream.Close()
            End Try

        End If

        ' The file is not in use (locked).
        Return False

    End Function

    ''' <summary>
    ''' Decided by the FileExtensions value that FileExtension maps the extension to, not by the raw
    ''' string; a Nothing file maps to Unknown and gives False.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsZip(fi As FileInfo) As Boolean
        Return If(fi.FileExtension = FileExtensions.zip, True, False)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsHtml(fi As FileInfo) As Boolean
        Return If(fi.FileExtension = FileExtensions.html, True, False)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsSCSS(fi As FileInfo) As Boolean
        Return If(fi.FileExtension = FileExtensions.scss, True, False)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsCSS(fi As FileInfo) As Boolean
        Return If(fi.FileExtension = FileExtensions.css, True, False)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsCSV(fi As FileInfo) As Boolean
        Return If(fi.FileExtension = FileExtensions.csv, True, False)
    End Function

    ''' <summary>
    ''' FileLocation counterpart of IsCSV, using that type's own FileExtension value.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsCSV(fi As FileLocation) As Boolean
        Return fi.FileExtension = FileExtensions.csv
    End Function

    ''' <summary>
    ''' Judged from the file name only, not from the content; the name goes through ToPathString
    ''' before the test.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsPlainText(ByVal fi As FileInfo) As String
        Return fi.Name.ToPathString.IsPlainText
    End Function

    ''' <summary>
    ''' Builds an HttpContent body for the file and tags it with a content type derived from the
    ''' file.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToHttpContent(file As FileInfo) As HttpContent

        Dim content As HttpContent

        ' Plain-text files become a StringContent built from PlainContent and cached in
        ' DicHttpContent; other files are read as bytes into a StreamContent.
        If file.IsPlainText Then

            Dim body As String = DicHttpContent.GetOrAdd(file,
                                                         Function() file.PlainContent)

            content = New StringContent(body)
        Else
            content = ToHttpContent(file.ReadAllBytes)
        End If

        ' The content type is set after either branch, from the file itself, so both kinds of body
        ' carry it.
        content.SetContentType(file)

        Return content

    End Function

    ''' <summary>
    ''' Like the byte overload, but the content type comes from the MimeType's DescriptionAttribute.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ToHttpContent(bytes As Byte(), mime As MimeType) As HttpContent
        Dim httpCont = ToHttpContent(bytes)
        httpCont.SetContentType(mime.DescriptionAttribute)
        Return httpCont
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToHttpContent(bytes As Byte()) As HttpContent
        ' MemoryStream(Byte()) wraps the given array, so the array should not be changed while the
        ' content is in use.
        Return New StreamContent(New MemoryStream(bytes))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function PlainContent(file As FileInfo) As String
        ' The IsSCSS flag is passed to the string PlainContent, so .scss files can be processed
        ' differently from other text files.
        Return file.ReadAllText.PlainContent(file.IsSCSS)
    End Function

    ''' <summary>
    ''' IsSame
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function IsSameFile(f1 As FileSystemInfo, f2 As FileSystemInfo) As Boolean

        ' And and Or evaluate both sides, which is harmless here because each side is only an Is
        ' Nothing test. Two Nothing values count as the same; exactly one Nothing counts as
        ' different.
        If f1 Is Nothing And f2 Is Nothing Then
            'No usar = con Nothing o dara error
            Return True
        ElseIf f1 Is Nothing Or f2 Is Nothing Then
            Return False
        Else

            ' Trailing separators are trimmed, so "C:\data\" and "C:\data" compare equal; the
            ' comparison itself is done by EsIgualA.
            Return f1.FullName.TrimFinalSlash.EsIgualA(f2.FullName.TrimFinalSlash)

        End If

    End Function

    ''' <summary>
    ''' Works from a path string without touching the disk. Example: "C:\docs\report.Backup.TXT"
    ''' gives the last segment "report.Backup.TXT" and the last dot part "txt", of length 3, so
    ''' ".txt" is mapped. "data.archive7z" gives "archive7z", of length 9, so the result is Unknown.
    ''' </summary>
    Public Function FileExtension(path As String) As FileExtensions

        'Get last
        Dim name As String = path.SplitSlashes.AsEnumerable.Last

        'Tiene que tener punto
        If name.Contains(".") Then

            ' Only the text after the final dot counts, lower-cased, so "a.tar.gz" is looked up as
            ' ".gz".
            Dim [partial] As String = name.Split(".").Last.ToLower

            ' Parts longer than five characters are not treated as extensions, and the function
            ' falls through to Unknown.
            If [partial].Length <= 5 Then
                Return (String.Concat(".", [partial])).ToFileExtension
            End If

        End If

        Return FileExtensions.Unknown

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function FileExtension(fi As FileInfo) As FileExtensions
        ' A Nothing FileInfo maps to Unknown instead of throwing, so checks such as IsZip return
        ' False for Nothing.
        If fi Is Nothing Then
            Return FileExtensions.Unknown
        End If

        Return fi.Extension.ToFileExtension
    End Function

    ''' <summary>
    ''' Creates the parent folder first so that writing to a new nested path does not fail.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub CreateDirectoryAndWriteText(fi As FileInfo, content As String)
        fi.Directory.CreateIfNotExists()
        fi.WriteText(content)
    End Sub

    ''' <summary>
    ''' Writes template content, after applying the replacements, only when the file does not
    ''' already exist.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub CreateIfNotExists(fi As FileInfo, content As String, sustituciones As IEnumerable(Of Replacement))

        ' The cached Exists decides, so existence is as of the last refresh of this FileInfo.
        ' Unlike CreateDirectoryAndWriteText, this method does not create the parent folder.
        If fi.Exists Then Exit Sub

        For Each sustitucion In sustituciones

            ' Replacements run in order over the running result, so a later key can match text
            ' produced by an earlier one. With content "{a}" and the pairs {a}→"{b}" then {b}→"x",
            ' the written content is "x".
            content = content.Replace(sustitucion.Key, sustitucion.Value)

        Next

        fi.WriteText(content)

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function IsNotNullAndExists(ByVal fi As FileInfo) As Boolean
        ' AndAlso short-circuits, so a Nothing file returns False without calling ExistsNow.
        Return fi IsNot Nothing AndAlso fi.ExistsNow
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function StartAndWaitAction(ByVal program As FileInfo,
                                       ByVal param As FileInfo,
                                       args As IEnumerable(Of String),
                                       engine As EngineContext) As String
        ' Puts the EntrecomillaDoble form of param's full path in front of args and hands the
        ' combined sequence to the list overload.
        Dim newArgs = {param.FullName.EntrecomillaDoble}.Concat(args)
        Return program.StartAndWaitAction(newArgs, engine)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function StartAndWaitAction(ByVal executable As FileInfo, args As String, engine As EngineContext) As String
        ' The single argument string is wrapped in a one-element array, so it is passed as one
        ' unit rather than split.
        Return executable.StartAndWaitAction({args}, engine)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function StartAndWaitAction(ByVal executable As FileInfo, params As IEnumerable(Of String), engine As EngineContext) As String
        ' The executable runs through a StartExecutableAction executed on the engine, and the
        ' method returns the action's Result after Execute.
        Dim action As New StartExecutableAction(executable, params)
        action.Execute(engine)
        Return action.Result
    End Function

    ''' <summary>
    ''' Ejecuta el archivo 'fileInfo' usando los 'arguments' indicados 
    ''' mediante System.Diagnostics.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function Start(fileInfo As FileInfo, arguments As String, Optional log As SimpleLog = Nothing) As Process
        ' The command line is logged before the launch, so it is recorded even when Process.Start
        ' throws.
        If log IsNot Nothing Then
            log.WriteLog($"{fileInfo.FullName.EntrecomillaDoble} {arguments}")
        End If
        ' UseShellExecute is not set here, unlike Start(FileInfo). The returned Process lets the
        ' caller wait for it or read its exit code.
        Return Process.Start(New ProcessStartInfo(fileInfo.FullName, arguments))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub Start(fileInfo As FileInfo)

        Try

            ' Existence is checked first, so a missing file shows the clear FileNotFoundException
            ' message in the box instead of a shell error.
            fileInfo.VerifyExistence

            ' UseShellExecute True lets the OS open documents with their associated program, not
            ' only executables.
            Process.Start(
                New ProcessStartInfo(fileInfo.FullName) With {.UseShellExecute = True}
            )
        Catch ex As Exception
            UserInteraction.Box(Literals.UnexpectedError, ex)
        End Try
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub Start(uri As Uri)

        Try

            ' file: URIs are turned back into local paths; folder URIs open Explorer, and file
            ' URIs launch the file.
            If uri.IsFileScheme Then
                Dim sFile As String = uri.AbsolutePath.UrlDecode
                If Not uri.IsDirectoryUri Then

                    Dim fi = sFile.ToFileInfo
                    Start(fi)
                Else

                    Dim dir = sFile.ToDirectoryInfo

                    dir.OpenInExplorer()

                End If
            Else

                ' For other schemes, a URI with a CustomProtocol is downloaded and the download is
                ' opened. Otherwise the URI string is shell-executed, which for http opens the
                ' default browser.
                Dim cp = uri.CustomProtocol
                If cp IsNot Nothing Then
                    'Los CustomProtocol son los Servicios de publicacion.
                    Start(uri.DownloadInTempDirectory)
                Else
                    Process.Start(New ProcessStartInfo(uri.ToString) With {.UseShellExecute = True})
                End If
            End If

        Catch ex As Exception
            UserInteraction.Box(Literals.UnexpectedError, ex)
        End Try
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function ToStream(file As FileInfo) As Stream

        ' Files under 10 by the Mb value are copied into memory, so the file handle is released
        ' right away. Larger files come back as an open FileStream that the caller must dispose.
        ' Example: a 3 MB file returns a MemoryStream, a 12 MB one a FileStream.
        If file.Mb < 10 Then

            Dim ms As New MemoryStream
            Using fileStream = New FileStream(file.FullName, FileMode.Open)
                fileStream.CopyTo(ms)
            End Using
            ' The position is reset to 0 because CopyTo leaves it at the end, and readers would
            ' otherwise see no data.
            ms.Position = 0
            ToStream = ms
        Else
            Dim archi As New FileStream(file.FullName, FileMode.Open, FileAccess.Read)
            Return archi
        End If

    End Function

    ''' <summary>
    ''' Comprueba si existe y si no lanza excepción
    ''' </summary>
    ''' <param name="file">El fichero al que se comprueba si existe.</param> 
    <Runtime.CompilerServices.Extension>
    Public Function VerifyExistence(ByVal file As FileInfo) As FileInfo
        Dim exists As Boolean

        ' An exception while checking, such as an invalid path or denied access, becomes a
        ' FileNotFoundException with the "not accessible" message, so callers need to catch only
        ' one type.
        Try
            exists = file.ExistsNow
        Catch ex As Exception
            Throw New FileNotFoundException(Literals.FileNotFoundOrNotAccessibleExceptionMessage + " " + file.FullName)
        End Try

        ' A missing file gets a different message from an inaccessible one; on success the same
        ' instance is returned for chaining.
        If Not exists Then
            Throw New FileNotFoundException(Literals.FileNotExistsColon + " " + file.FullName)
        End If

        Return file
    End Function

    ''' <summary>
    ''' Comprueba si existe y si no lanza excepción
    ''' </summary>
    ''' <param name="dir">El fichero al que se comprueba si existe.</param>
    <Runtime.CompilerServices.Extension>
    Public Function VerifyExistence(ByVal dir As DirectoryInfo) As DirectoryInfo
        Dim exists As Boolean
        ' Directory problems are also raised as FileNotFoundException, not
        ' DirectoryNotFoundException, so catch blocks must use that type.
        Try
            exists = dir.ExistsNow
        Catch ex As Exception
            Throw New FileNotFoundException(Literals.DirectoryNotFoundOrNotAccessibleExceptionMessage + " " + dir.FullName)
        End Try

        If Not exists Then
            Throw New FileNotFoundException(Literals.DirectoryNotFoundExceptionMessage + " " + dir.FullName)
        End If

        Return dir
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub TryDelete(ByVal File As FileInfo)
        ' Every exception from Delete is swallowed, so callers cannot tell whether the file is
        ' gone.
        Try
            File.Delete()
        Catch ex As Exception

        End Try
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function TryReadXmlDocument(ByVal fi As FileInfo) As XDocument
        ' Any load or parse failure yields Nothing, the fallback passed to CoreModule.Try.
        Return CoreModule.[Try](Function() XDocument.Load(fi.FullName), Nothing)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub CopyOverwrittingTo(source As FileInfo, destino As FileInfo)

        ' The source is checked before anything is deleted, so a missing source leaves an existing
        ' destination untouched.
        If Not source.ExistsNow Then
            Throw New FileNotFoundException(source.FullName)
        End If

        ' The destination is removed first because CopyTo uses File.Copy without overwrite.
        destino.DeleteIfExists()
        CopyTo(source, destino)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub CopyTo(source As FileInfo, destino As FileInfo)
        destino.Directory.CreateIfNotExists()
        ' File.Copy without an overwrite flag throws IOException when destino already exists.
        System.IO.File.Copy(source.FullName, destino.FullName)
        destino.Refresh()    'Coge las propiedades actuales del archivo cuando se copió
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function EntrecomillaDoble(file As FileSystemInfo) As String
        ' Works on ToString, which for a FileInfo is the path it was created with, possibly
        ' relative, and not necessarily FullName.
        Return file.ToString.EntrecomillaDoble
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ReadContentWithoutYaml(file As FileInfo) As String

        ' Cached per file; the stored value is the text after RemoveYamlHeader, passed through
        ' TrimAllWhitespace.
        Return DicReadContentWithoutYaml.GetOrAdd(file,
                                                  Function()
                                                      Return file _
                                                      .RemoveYamlHeader _
                                                      .TrimAllWhitespace
                                                  End Function)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function CopyTo(source As FileInfo, destination As DirectoryInfo) As FileInfo
        ' Creates the folder if needed, builds destination\<source name>, deletes any file already
        ' there and copies, then returns the target. Example: C:\a\x.txt into D:\out gives
        ' D:\out\x.txt.
        If Not destination.ExistsNow Then
            destination.Create()
        End If
        CopyTo = destination.Combine(source.Name)
        CopyTo.DeleteIfExists()
        source.CopyTo(CopyTo)

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ToFileLocation(file As FileInfo) As FileInfoLocation
        ' Nothing maps to Nothing instead of a location around a null file.
        If file Is Nothing Then Return Nothing
        Return New FileInfoLocation(file)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub UnzipToDirectory(zipfile As FileInfo, target As DirectoryInfo)
        ' ZipFile.ExtractToDirectory with two arguments creates the target folder if needed and
        ' throws when an extracted file would overwrite an existing one.
        System.IO.Compression.ZipFile.ExtractToDirectory(zipfile.FullName, target.FullName)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub WriteTextWithoutBOM(file As FileInfo, text As String)
        ' File.WriteAllText without an encoding writes UTF-8 without a byte order mark and
        ' overwrites any existing file.
        System.IO.File.WriteAllText(file.FullName, text)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function ChangeExtension(fi As FileInfo, [extension] As FileExtensions) As FileInfo
        ' Turns the enum value into its DefaultExtension string and reuses the string overload.
        Return fi.ChangeExtension([extension].DefaultExtension)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ChangeExtension(fi As FileInfo, extensionWithDot As String) As FileInfo
        ' Only an extension with a leading dot is accepted; "csv" without a dot raises
        ' NotImplementedException. From C:\a\report.txt and ".csv" the result is a new FileInfo
        ' for C:\a\report.csv, and nothing is renamed on disk.
        If Not extensionWithDot.StartsWith(".") Then Throw New NotImplementedException
        Return fi.Directory.Combine(fi.NameWithoutExtension & extensionWithDot)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function MarkdownH1(md As FileInfo) As String
        ' Reads through the FileLocation form of MarkdownH1.
        Return md.ToFileLocation.MarkdownH1
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function MarkdownH1(content As String) As String
        If content Is Nothing Then Return Nothing

        ' Takes the first line that starts with exactly "# ", so "## Part" lines are skipped. For
        ' the lines "intro", "## Part" and "# Title " the result is "Title" after
        ' TrimAllWhitespace. With no such line, the null-conditional yields Nothing.
        Return content _
        .Lines _
        .FirstOrDefault(Function(line) line.StartsWith("# ")) _
        ?.Substring(2) _
        .TrimAllWhitespace
    End Function

    ''' <summary>
    ''' Extracts a .nupkg into a temporary folder next to the package and copies the relevant
    ''' content into out. It then removes the temporary folder and any ExecutionStub executables at
    ''' the top of out.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub UnzipNugetTo(file As FileInfo, ByVal [out] As DirectoryInfo, Optional simpleLog As SimpleLog = Nothing)

        ' Checked by the mapped extension, so a renamed zip is rejected even if its content is a
        ' package.
        If file.FileExtension <> FileExtensions.nupkg Then
            Throw New SydadexException(String.Format(Literals.NotANugetPackageParameterBetweenParentheses, file.Name))
        End If

        Dim tempDir As DirectoryInfo = file.Directory.CreateTempDirectory

        file.UnzipInto(tempDir)

        If simpleLog IsNot Nothing Then
            simpleLog.WriteLog(String.Format(Literals.UnzippedNUPKGIntoParameter, tempDir.FullName.EntrecomillaDoble))
        End If

        Dim libDir = tempDir.CombineDirectory("lib")

        Dim dir As DirectoryInfo

        ' With no .nuspec at the top, the whole extraction is copied. A package with a .nuspec
        ' must have a lib folder with exactly one subfolder, such as lib\net48, and the contents
        ' of that subfolder are copied. Any other layout throws.
        If Not tempDir.FindFilesTopDirectory("*.nuspec").Any Then

            dir = tempDir

        ElseIf libDir.Exists AndAlso libDir.GetDirectories.Count = 1 Then

            dir = libDir.GetDirectories.Single

        Else
            Throw New SydadexException(String.Format(Literals.TheNugetPackageNotHasExpectedContentParameterBetweenParentheses, file.Name))
        End If

        ' Copying happens before cleanup; if it throws, the temporary folder is left behind.
        dir.CopyOverwrittingTo([out])

        If simpleLog IsNot Nothing Then
            simpleLog.WriteLog(String.Format(Literals.CopiedParameterIntoParameter, dir.Name.EntrecomillaDoble, [out].FullName.EntrecomillaDoble))
        End If

        tempDir.DeleteIfExists(simpleLog)

        ' ToList materializes the search before deleting, so the deletions do not affect the
        ' enumeration.
        For Each item In [out].FindFilesTopDirectory("*ExecutionStub.exe").ToList
            item.DeleteIfExists(simpleLog)
        Next
    End Sub

    ''' <summary>
    ''' Se extrae el contenido de {file} dentro de la propiedad {[out]}
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub UnzipInto([file] As FileInfo, [out] As DirectoryInfo)
        ' Unlike UnzipToDirectory, the output folder is created explicitly first; files with the
        ' same names already present still make the extraction throw.
        [out].CreateIfNotExists
        ZipFile.ExtractToDirectory([file].FullName, [out].FullName)
    End Sub


    <Runtime.CompilerServices.Extension>
    Public Sub AddLine(file As FileInfo, line As String)

        ' A missing file ends up containing just the line. An existing file is read whole, the
        ' line is added through the string AddLine, and the file is rewritten.
        Dim contenido As String = line

        If file.Exists Then contenido = file.ReadAllText.AddLine(line)

        ' The folder is created before writing, so a first line can go to a new nested path.
        file.Directory.CreateIfNotExists()

        file.WriteText(contenido)

    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function IsExecutable(file As FileInfo) As Boolean
        ' Compares the lower-cased extension, so "RUN.BAT" counts; a Nothing file returns False.
        Return file IsNot Nothing AndAlso file.Extension.ToLower.IsIn({".exe", ".cmd", ".bat"})
    End Function

    ''' <summary>
    ''' Sign the file
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub Sign(file As FileInfo)
        ' The whole text is replaced in place by its SqlSigned form.
        file.WriteText(file.ReadAllText.SqlSigned)
    End Sub

    ''' <summary>
    ''' '(no existe)' si no existe
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function ExistsInfo(file As FileInfo) As String
        ' Suited to messages: "NULL" for Nothing, the path when the cached Exists is true, and
        ' otherwise the path followed by " (no existe)".
        If file Is Nothing Then
            Return "NULL"
        ElseIf file.Exists Then
            Return file.FullName
        Else
            Return file.FullName + " (no existe)"
        End If
    End Function

    ''' <summary>
    ''' Throw an error if any error ocurred.
    ''' Only downloads is the taget don't exists.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub DownloadIfNotExists(target As FileInfo, source As Uri, Optional progress As DownloadProgress = Nothing)
        ' The cached Exists decides, so a FileInfo created before another process wrote the file
        ' may download it again.
        If target.Exists Then Exit Sub
        source.DownloadTo(target, progress)
    End Sub

    ''' <summary>
    ''' Throw an error if any error ocurred.
    ''' Only downloads is the target don't exists.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function DownloadIfNotExists(targetDir As DirectoryInfo, source As Uri, Optional progress As DownloadProgress = Nothing) As FileInfo
        targetDir.CreateIfNotExists()
        ' The file name comes from source.GetFilename, so two URIs ending in the same name share
        ' one target, and the second one is skipped.
        Dim target = targetDir.Combine(source.GetFilename)
        target.DownloadIfNotExists(source, progress)
        DownloadIfNotExists = target
    End Function

    ''' <summary>
    ''' Throw an error if any error ocurred.
    ''' Only downloads is the target don't exists.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function DownloadIfNotExistsTo(source As Uri, targetDir As DirectoryInfo, Optional progress As DownloadProgress = Nothing) As FileInfo
        ' Same as the DirectoryInfo overload, with the arguments in URI-first order for chaining
        ' from a Uri.
        Return targetDir.DownloadIfNotExists(source, progress)
    End Function

    <Runtime.CompilerServices.Extension>
    Private Function ZipArchive(ByVal [file] As FileInfo, mode As ZipArchiveMode) As ZipArchive

        ' The archive owns the opened FileStream and closes it when disposed. Create mode opens
        ' the file for writing; every other mode opens it read-only.
        If mode = ZipArchiveMode.Create Then
            Return New ZipArchive(System.IO.File.OpenWrite([file].FullName), mode)
        Else
            Return New ZipArchive(System.IO.File.OpenRead([file].FullName), mode)
        End If

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function ReadZipArchive(ByVal [file] As FileInfo) As ZipArchive
        ' The caller must dispose the returned archive to release the file.
        Return [file].ZipArchive(ZipArchiveMode.Read)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function CreateZipArchive(ByVal zipFile As FileInfo) As ZipArchive
        Return zipFile.ZipArchive(ZipArchiveMode.Create)
    End Function

    ''' <summary>
    ''' Crea el archivo zip.
    ''' Añade files.
    ''' No cierra archive
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub CreateZipArchive(ByVal zipFile As FileInfo, files As IEnumerable(Of FileInfo))

        ' Each file is added under its bare name, so folder structure is not kept. Disposing the
        ' archive at the end of the Using block writes the central directory and closes the zip
        ' file.
        Using archive = zipFile.CreateZipArchive
            For Each fichero In files
                archive.AddEntry(fichero, name:=fichero.Name)
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Scribes the file into archive with {name}.
    ''' Doesn´t close archive.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Private Sub AddEntry(archive As ZipArchive, ByVal [file] As FileInfo, name As String)

        ' Uses optimal compression. The source is read with FileShare.Read so other readers are
        ' not blocked, and both streams are closed after the copy.
        Dim entry = archive.CreateEntry(name, CompressionLevel.Optimal)
        'Leer el archivo y escribir en un nuevo entry del archive.
        Using archiveStream As Stream = [file].StreamForReading()
            Using entryStream As Stream = entry.Open()
                archiveStream.CopyTo(entryStream)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Crea un stream para la lectura de un fichero.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function StreamForReading(ByVal [file] As FileInfo) As System.IO.Stream
        ' Opens an existing file for reading while letting others read too; throws
        ' FileNotFoundException if the file is missing.
        Return System.IO.File.Open([file].FullName, FileMode.Open, FileAccess.Read, FileShare.Read)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function StreamForWriting(ByVal File As System.IO.FileInfo) As System.IO.Stream
        ' FileMode.Create truncates or creates the file, and FileShare.None blocks any other
        ' handle until the stream is disposed; the folder must already exist.
        Return System.IO.File.Open(File.FullName, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function UnZipDirectory(zip As FileInfo, [out] As DirectoryInfo) As DirectoryInfo

        ' The expected output is out\<zip name without extension>; for example, C:\in\docs.zip
        ' into C:\out gives C:\out\docs.
        Dim output As DirectoryInfo = [out].CombineDirectory(zip.NameWithoutExtension)

        ' Both checks run before extracting. A zip whose entries do not share a single root named
        ' like the zip, or an existing target folder, leaves the disk unchanged.
        If zip.IsDirectoryZipped = False Then Throw New SydadexException(String.Format(Literals.TheZipNotContainsCompressedFolderParameterBetweenParentheses, zip.FullName))
        If output.Exists Then Throw New SydadexException(String.Format(Literals.TheFolderParameterBetweenQuotesAlreadyExists, output.FullName))

        ' Extraction targets out, not output, because the entries already start with the root
        ' folder name.
        zip.UnzipInto([out])
        ' Refresh makes output.Exists report the folder created by the extraction.
        output.Refresh()
        Return output
    End Function

    ''' <summary>
    ''' Usa el engine para que se ajuste al dry.
    ''' Usado para comprimir sin examinar el contenido.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub ZipTo(file As FileInfo, zip As FileInfo, engine As EngineContext)
        ' Only builds the ZipToAction with source and target; the engine runs it.
        engine.Execute(
            New ZipToAction With {
                .Source = file,
                .Target = zip
            }
        )
    End Sub

    ''' <summary>
    ''' La carpeta zip directory se llama igual que el zip (sin extension).
    ''' </summary>
    ''' <param name="zipFile"></param>
    ''' <returns></returns>
    <Runtime.CompilerServices.Extension>
    Public Function IsDirectoryZipped(zipFile As FileInfo) As Boolean
        ' True only when all entries share one root and that root equals the zip name without
        ' extension, as with docs.zip holding docs/a.txt and docs/sub/b.txt.
        Dim zippedName As String = DirectoryZippedName(zipFile)
        Return zippedName IsNot Nothing AndAlso zippedName = zipFile.NameWithoutExtension
    End Function


    <Runtime.CompilerServices.Extension>
    Public Function DirectoryZippedName(zipFile As FileInfo) As String
        Dim eso As New List(Of String)
        ' Entry names are copied into a list inside the Using block, so the archive and its file
        ' handle are closed before the analysis.
        Using zip = zipFile.ReadZipArchive()

            eso = zip.Entries _
                .Select(Function(e) e.FullName).
                ToList
        End Using
        ' The root of each entry is the part before its first "/". Entries "docs/a.txt" and
        ' "docs/b.txt" give {"docs"}; adding "readme.txt" gives two roots, and the result is
        ' Nothing. An archive with no entries also returns Nothing.
        Dim raicesDistintas = eso.Select(Function(e) e.Split("/").First).Distinct.ToList

        If raicesDistintas.Count = 1 Then
            Return raicesDistintas.Single
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Fichero de salida (que existe tras el proceso). No uso el uri.
    ''' El stream está bloqueado por esto entonces.
    ''' Falla si el zip contiene más de un archivo
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub ExtractFromZip([out] As FileInfo, zipFile As FileInfo)
        'Original: http://www.dotnetperls.com/ziparchive

        Using zip = zipFile.ReadZipArchive

            ' Exactly one entry is required; an empty archive fails the same check and gets the
            ' same message.
            If zip.Entries.Count <> 1 Then
                Throw New SydadexException(String.Format(Literals.TheCompressedFileParameterBetweenQuotesContainsMoreThanOneFile, zipFile.FullName))
            End If

            [out].Directory.CreateIfNotExists()

            ' The entry stream is written through WriteStream, so an out file locked by LockFile
            ' is unlocked and relocked around the write.
            Using stream = zip.Entries.Single.Open
                [out].WriteStream(stream)
            End Using
        End Using
    End Sub


    <Runtime.CompilerServices.Extension>
    Public Function ReadDataset([file] As FileInfo) As DataSet

        ' A zipped dataset is first extracted to a temporary .xml file, read from there, and the
        ' temporary file is deleted; if reading throws, the temporary file remains.
        If [file].FileExtension = FileExtensions.zip Then

            Dim temp = TempDirectory.GetTempFile(FileExtensions.xml)
            ExtractFromZip(temp, [file])

            ReadDataset = temp.ReadDataset

            temp.DeleteIfExists()
        Else
            ' Other files go through ToStream, and the Using block disposes the FileStream or
            ' MemoryStream after the read.
            Using stream As Stream = [file].ToStream
                ReadDataset = stream.ReadDataset
            End Using
        End If

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TryJsonDeserialize(Of T)([file] As FileInfo) As T
        ' A missing file or a failed parse gives Nothing, which for a value type T is its default,
        ' for example 0 for Integer.
        If Not [file].Exists Then Return Nothing
        Return CoreModule.[Try](Function() file.JsonDeserialize(Of T), Nothing)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function JsonDeserialize(Of T)(file As FileInfo) As T
        Return file.ReadAllText.JsonDeserialize(Of T)
    End Function

    ''' <summary>
    ''' Mantiene el orden de aparición
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function DistinctFiles(inputFiles As IEnumerable(Of FileInfo)) As IEnumerable(Of FileInfo)

        ' Use HashSet to track seen file paths (case-insensitive)
        Dim seenPaths As New HashSet(Of String)
        ' List to store distinct files
        Dim distinctList As New List(Of FileInfo)

        ' Iterate through input files
        For Each file In inputFiles
            ' Check if the file's path exists in the HashSet
            If Not seenPaths.Contains(file.FullName.ToLower) Then
                ' Add the file to the distinct list
                distinctList.Add(file)
                ' Add the file path to the HashSet
                seenPaths.Add(file.FullName.ToLower)
            End If
        Next

        ' Return the list of distinct files
        Return distinctList
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsWorkflowFile([file] As FileInfo) As Boolean
        ' A file counts as a workflow only when TryGetWorkflowAction returns an action.
        Return [file].TryGetWorkflowAction IsNot Nothing
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TryGetWorkflow([file] As FileInfo) As Workflow
        Dim action = [file].TryGetWorkflowAction
        If action Is Nothing Then Return Nothing
        Return action.TryGetWorkflow
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TryGetWorkflowAction([file] As FileInfo) As EngineAction
        ' The case-insensitive check for "WORKFLOW" in the text avoids deserializing files that
        ' cannot be workflows. Files that contain the word but fail to deserialize, or carry no
        ' workflow, still return Nothing.
        If Not [file].ReadAllText.ContainsInsensitive("WORKFLOW") Then Return Nothing

        Dim action = [file].TrySydadexDeserializeAction
        Return If(action?.TryGetWorkflow Is Nothing, Nothing, action)
    End Function

    ''' <summary>
    ''' Local disk file have Extension as "camelCase like JPG"
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function [Is]([file] As FileInfo, fileExtensions As FileExtensions) As Boolean
        ' Each extension listed for the value is compared through EsEquivalente with the file's
        ' raw Extension, such as ".JPG"; a Nothing file gives False.
        Return [file] IsNot Nothing AndAlso
            fileExtensions.Extensions _
                          .Any(Function(ext) ext.EsEquivalente([file].Extension))
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TrySydadexDeserialize(Of T)(file As FileInfo) As T
        Return file.ToFileLocation.TrySydadexDeserialize(Of T)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TrySydadexDeserializeAction([file] As FileInfo) As EngineAction
        ' Deserialization errors become Nothing through CoreModule.Try.
        Return CoreModule.[Try](Function() [file].SydadexDeserializeAction, Nothing)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function SydadexDeserializeAction([file] As FileInfo) As EngineAction
        ' Deserialization goes through the FileLocation form and its CronoDeserializeAction.
        Return [file].ToFileLocation.CronoDeserializeAction
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function MarkdownMail(file As FileInfo, Optional engine As EngineContext = Nothing) As MailMessage
        Return MarkdownMail(file.ToFileLocation, engine)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function MarkdownMail([file] As FileLocation, Optional engine As EngineContext = Nothing) As MailMessage

        ' The file must exist; otherwise a FileNotFoundException carries the location text.
        If Not file.Exists Then
            Throw New FileNotFoundException([file].ToString)
        End If

        ' Without an engine a new EngineContext is used; the same engine also resolves the
        ' attachment paths below.
        If engine Is Nothing Then engine = New EngineContext

        ' Header values come from the YAML front matter keys Subject, From, To, Cc, Bcc, ReplyTo
        ' and Attachments.
        Dim subject As String = [file].YamlValue(Of String)("Subject")
        Dim from As MailAddress = [file].YamlValue(Of String)("From").ToMailAddress
        Dim [to] As IEnumerable(Of MailAddress) = [file].YamlValue(Of String)("To").ToMailAddresses
        Dim cc As IEnumerable(Of MailAddress) = [file].YamlValue(Of String)("Cc").ToMailAddresses
        Dim bcc As IEnumerable(Of MailAddress) = [file].YamlValue(Of String)("Bcc").ToMailAddresses
        Dim replyTo As IEnumerable(Of MailAddress) = [file].YamlValue(Of String)("ReplyTo").ToMailAddresses
        Dim attachments As IEnumerable(Of String) = [file].YamlValue(Of IEnumerable(Of String))("Attachments")

        ' The body is built as XML elements from the markdown using the engine, then serialized
        ' and sent as HTML.
        Dim xbody As IEnumerable(Of XElement) = ExtensionesDeStringForMarkdpwn.BuildMarkdownMail([file], engine)

        Dim m As New MailMessage With {
                .Subject = subject,
                .Body = xbody.ToXml,
                .IsBodyHtml = True
            }

        ' From is assigned only when the header gives one, leaving MailMessage's own default
        ' otherwise.
        If from IsNot Nothing Then
            m.From = from
        End If

        m.To.AddRange([to])
        m.CC.AddRange(cc)
        m.Bcc.AddRange(bcc)
        m.ReplyToList.AddRange(replyTo)

        ' EmptyIfNull makes a missing Attachments key mean no iterations. Each path must exist, or
        ' VerifyExistence throws and no message is returned.
        For Each path As String In attachments.EmptyIfNull
            Dim fi As FileLocation = path.ToFileLocation(engine)
            fi.VerifyExistence()    'Tiene que existir
            m.AddAttachment(fi)
        Next

        Return m

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsCmdFile(file As FileInfo) As Boolean
        ' The .cmd extension alone is not enough; the file must also exist, so a missing .cmd file
        ' gives False.
        Return file.ExistsNow AndAlso
               file.FileExtension = FileExtensions.cmd
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsBatFile(file As FileInfo) As Boolean
        ' As with IsCmdFile, existence is required along with the .bat extension.
        Return file.ExistsNow AndAlso
               file.FileExtension = FileExtensions.bat
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsMarkdownMail(file As FileInfo) As Boolean
        Return file.ToFileLocation.IsMarkdownMail
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsMarkdownMail(file As FileLocation) As Boolean

        ' Or evaluates both conditions. A file counts as mail only when it exists, has the .md
        ' extension, and its YAML front matter has a Subject value.
        If Not file.Exists Or file.FileExtension <> FileExtensions.md Then Return False

        Dim property_subject As String
        property_subject = file.YamlValue(Of String)("Subject")
        Return property_subject IsNot Nothing

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsScriptOrJob(file As FileInfo) As Boolean
        ' Plain string comparison of the raw extension ignoring case, so ".SQL" also matches.
        Return file.Extension.Equals(".sql", StringComparison.OrdinalIgnoreCase) OrElse
               file.Extension.Equals(".job", StringComparison.OrdinalIgnoreCase)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsJobFile(file As FileInfo) As Boolean
        ' Any one of three tests qualifies: a .job extension, a markdown mail with a Subject, or
        ' an existing .cmd file.
        Return file.FileExtension = FileExtensions.job OrElse
               file.IsMarkdownMail OrElse
               file.IsCmdFile
    End Function

    ''' <summary>
    ''' Uses a descriptive name
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function Description([file] As FileInfo) As String
        ' Nothing for a missing or Nothing file.
        If [file] Is Nothing OrElse Not [file].ExistsNow Then Return Nothing

        ' The candidates, in order, are the Name of the deserialized action when it is an
        ' AuditableAction, then the file name.
        Return (New Func(Of String)() {Function() [file].TrySydadexDeserializeAction.IfType(Of AuditableAction)?.Name,
                                       Function() [file].Name}).Coalesce
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function TryYamlDeserialize(Of T)([file] As FileInfo) As T
        ' A missing file or failed deserialization gives Nothing.
        If Not file.ExistsNow Then Return Nothing
        Return CoreModule.[Try](Function() file.YamlDeserialize(Of T), Nothing)
    End Function

    ''' <summary>
    ''' Retorna un elemento nuevo si el argumento de entrada
    ''' es nulo.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function NewIfNull(Of T)(item As T) As T
        ' When item is Nothing, a new instance of T's concrete type is created through
        ' InvokeConstructor; otherwise item is returned unchanged.
        Return If(
            item IsNot Nothing,
            item,
            GetType(T).ConcreteType.InvokeConstructor)
    End Function

    ''' <summary>
    ''' Usa la configuracion YAML incluida 
    ''' al principio del fichero.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function YamlDeserialize(Of T)([file] As FileInfo,
                                          password As String) As T
        ' The file content is decrypted with the password before being parsed as YAML.
        Dim content As String = file.ReadAllTextEncrypted(password)
        Dim config As New YamlDictionary(content)
        Return config.YamlDeserialize(Of T)()
    End Function


    ''' <summary>
    ''' Usa la configuracion YAML incluida 
    ''' al principio del fichero.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function YamlDeserialize(Of T)([file] As FileInfo) As T
        ' YamlDictionary is built from the file itself rather than from text read here.
        Dim config As New YamlDictionary([file])
        Return config.YamlDeserialize(Of T)()
    End Function

    ''' <summary>
    ''' Usa la configuracion YAML incluida 
    ''' al principio del fichero.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function YamlDeserialize(Of T)(uri As Uri) As T
        ' The URI is read through FileLocation, so it works for whatever locations that type can
        ' read.
        Dim config As New YamlDictionary(uri.ToFileLocation.ReadAllText)
        Return config.YamlDeserialize(Of T)()
    End Function


    ''' <summary>
    ''' Rellena los valores de {item} segun el YAML del archivo {file}.
    ''' Return {item} para uso inline.
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function YamlDeserializeInto(Of T)([file] As FileInfo, item As T) As T
        Dim config As New YamlDictionary([file])
        ' Fills the given item and returns it.
        Return config.YamlDeserializInto(item)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function YamlContainsKey([file] As FileInfo, key As String) As Boolean
        Dim config As New YamlDictionary([file])
        Return config.ContainsKey(key)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function YamlValue(Of T)([file] As FileInfo,
                                    key As String,
                                    Optional defaultValue As T = Nothing) As T
        ' A missing file returns Nothing, not defaultValue; defaultValue is passed on only for
        ' existing files.
        If Not file.ExistsNow Then Return Nothing
        Dim config As New YamlDictionary([file])
        Return config.GetValue(Of T)(key, defaultValue)
    End Function

    ''' <summary>
    ''' Write a new yaml header if any.
    ''' Optionally write a new content if any.
    ''' Without BOM
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Sub WriteYaml([file] As FileInfo, yml As YamlDictionary, Optional content As String = Nothing)
        Dim sb As New System.Text.StringBuilder
        ' Header first, then content, each followed by a line break; with both Nothing, an empty
        ' file is written.
        If yml IsNot Nothing Then sb.AppendLine(yml.HeaderWithMarks)
        If content IsNot Nothing Then sb.AppendLine(content)

        file.WriteText(sb.ToString)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub WriteYamlHeader([file] As FileInfo, header As YamlDictionary)
        ' The body comes from ReadContentWithoutYaml, so it is the cached, trimmed text that gets
        ' written back under the new header.
        file.WriteYaml(header, [file].ReadContentWithoutYaml)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub RemoveYamlValue([file] As FileInfo, key As String)
        ' Read, change, rewrite: the header is loaded, the key removed, and the whole file written
        ' again with the body from the cache.
        Dim config As New YamlDictionary([file])
        config.RemoveYamlValue(key)
        file.WriteYamlHeader(config)    'No deja escribir el contenido tal cual porque lo extrae del yaml.
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub AddYamlValue(Of T)([file] As FileInfo, key As String, value As T)
        ' Same read, change and rewrite sequence as RemoveYamlValue, adding the key instead.
        Dim config As New YamlDictionary([file])
        config.AddYamlValue(key, value)
        file.WriteYamlHeader(config)    'No deja escribir el contenido tal cual porque lo extrae del yaml.
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub WriteEncrypted(file As FileInfo, textContent As String, password As String)
        ' The encrypted text, with its YAML header, replaces the whole file content.
        Dim encryptedContent = textContent.EncryptWithYamlHeader(password)
        file.WriteText(encryptedContent)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function ReadAllTextEncrypted(file As FileInfo, password As String) As String

        ' EncryptedText gives Nothing for a missing or unencrypted file, and that value is what
        ' goes to Decrypt.
        Dim yamlHeader As String = file.EncryptedText
        Dim content As String = yamlHeader.Decrypt(password)
        Return content

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsEncrypted(file As FileInfo) As Boolean
        ' The string overload in ExtensionesDeString is named explicitly and tests the header
        ' text; a missing file gives False.
        Return file.ExistsNow AndAlso
               ExtensionesDeString.IsEncrypted(file.YamlHeader)
    End Function

    ''' <summary>
    ''' Retornara el texto encriptado tal cual se lee del archivo
    ''' Nothing si no existe o si no esta encryptado
    ''' </summary>
    <Runtime.CompilerServices.Extension>
    Public Function EncryptedText(file As FileInfo) As String

        EncryptedText = Nothing

        ' Both Exists and IsEncrypted must hold; the returned text has the YAML removed and all
        ' its lines joined.
        If file.Exists AndAlso file.IsEncrypted Then
            EncryptedText = file.ReadAllText.RemoveYamlJoinAllLines
        End If

    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub WriteText(file As FileInfo, xdoc As XDocument)
        ' Only the root element is written, so the document's declaration and any top-level
        ' comments are not.
        file.WriteText(xdoc.Root)
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Sub WriteText(file As FileInfo, xml As XElement)
        ' The element's ToXml text is written through WriteText.
        file.WriteText(xml.ToXml)
    End Sub


End Module
