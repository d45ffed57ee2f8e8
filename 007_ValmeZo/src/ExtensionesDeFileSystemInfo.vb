' Extension methods over System.IO file and directory objects resolve parent, containing and root
' directories, collect authorizations along the folder chain and build engine contexts. They also
' offer small helpers for markdown detection, JSON reading and opening files in an editor. The
' FileInfo and DirectoryInfo overloads of EngineContext convert to location objects and reuse the
' location-based builder. Authorizations recurses upward through ParentDirectory, so rules of
' outer folders are yielded before those of inner ones.
Imports System.Text.Json
Imports Sydadex.Sql

Public Module ExtensionesDeFileSystemInfo
    <System.Runtime.CompilerServices.Extension>
    Public Function ParentDirectory(fi As IO.FileSystemInfo) As IO.DirectoryInfo
        ' A file yields its containing folder and a directory yields its parent; any other
        ' FileSystemInfo, or a drive root, yields Nothing.
        Return If(TypeOf fi Is IO.FileInfo, fi.Cast(Of IO.FileInfo).Directory, TryCast(fi, IO.DirectoryInfo)?.Parent)
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function IsMarkdown(file As IO.FileInfo) As Boolean
        Dim extensionesMarkdown As String() = {".md", ".markdown"}
        ' The extension is lower-cased before the comparison, so ".MD" and ".Markdown" both match.
        Return file.Extension.ToLower.IsIn(extensionesMarkdown)
    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function TryAuthorizations(fi As IO.FileSystemInfo) As IEnumerable(Of IAuthorization)

        ' The fallback given to [Try] is a single default-deny entry rather than an empty list.
        Return [Try](Function() Authorizations(fi).ToList(),
                New List(Of IAuthorization)({AuthenticatedUser.DefaultDeny}))

    End Function

    <Runtime.CompilerServices.Extension>
    Public Function MarkdownEngineContext(cat As ICommonCatalog) As EngineContext
        Dim toret As New EngineContext
        ' A null catalog leaves an empty catalog list and no connection, since the connection
        ' comes from the catalog's data source.
        toret.Catalogs = New ICommonCatalog() {cat}.SkipNulls.ToList()
        toret.Connection = cat?.DataSource
        toret.ParseOptions = Device.CurrentWindowsUser.DefaultParseOptions

        Return toret
    End Function


    <Runtime.CompilerServices.Extension>
    Public Function FileSystemDirectory(fs As IO.FileSystemInfo) As IO.DirectoryInfo
        If TypeOf fs Is IO.DirectoryInfo Then Return DirectCast(fs, IO.DirectoryInfo)

        Return fs.ParentDirectory
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function EngineContext(fs As IO.FileInfo, Optional root As IO.DirectoryInfo = Nothing) As EngineContext
        Return fs _
            .ToFileLocation _
            .EngineContext
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function EngineContext(fs As IO.DirectoryInfo, Optional root As IO.DirectoryInfo = Nothing) As EngineContext
        Return fs _
            .ToDirectoryLocation _
            .EngineContext
    End Function

    <Runtime.CompilerServices.Extension>
    Public Sub OpenWithTextEditor(fs As IO.FileSystemInfo)
        Dim editor = Files.DefaultTextEditor
        ' A missing file is ignored; with no default editor, the editor's download page is opened
        ' instead, and otherwise the path is double-quoted so spaces survive as one argument.
        If Not fs.Exists Then Return

        If editor Is Nothing Then
            Start("https://code.visualstudio.com/".ToUri)
        Else
            editor.Start(fs.FullName.EntrecomillaDoble, Nothing)
        End If
    End Sub

    <Runtime.CompilerServices.Extension>
    Public Function ReadJsonElement(fi As IO.FileInfo) As Text.Json.JsonElement
        Return fi.ReadAllText().ToJsonElement()
    End Function

    <Runtime.CompilerServices.Extension>
    Public Function RootDirectory(fs As IO.FileSystemInfo) As IO.DirectoryInfo
        Dim fsDir As IO.DirectoryInfo = fs.FileSystemDirectory()
        ' A file is first mapped to its folder, the root is searched from there, and it is
        ' returned only when it is a real directory location.
        Dim root As IDirectoryLocation = fsDir?.ToDirectoryLocation().FindRoot()

        Return TryCast(root, DirectoryInfoLocation)?.Directory

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Iterator Function Authorizations(fi As IO.FileSystemInfo) As IEnumerable(Of IAuthorization)
        ' Recursion ends when ParentDirectory returns Nothing at the top of the tree; own
        ' authorizations are added after all inherited ones, and only for items that exist.
        If fi Is Nothing Then Return

        For Each a In fi.ParentDirectory().Authorizations()
            Yield a
        Next

        If fi.Exists Then
            For Each a In fi.AutorizacionesPropias().EmptyIfNull
                Yield a
            Next
        End If
    End Function

End Module
