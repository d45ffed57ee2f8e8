' Derives a logger, first catalog, project name and local project directory from an engine
' context, tolerating missing parts where it can.
Imports System.IO
Imports Sydadex.Sql

Public Module ExtensionesDeEngineContext
  <System.Runtime.CompilerServices.Extension>
  Public Function Logger(ByVal engine As ISharedContext) As Logger
    ' CurrentLogger is read only when the context is an EngineContext. Otherwise the fallback is a
    ' new Logger.
    Return IfIsNull([TryCast](Of EngineContext)(engine)?.CurrentLogger, New Logger)
  End Function

  <System.Runtime.CompilerServices.Extension>
  Public Function FirstCatalog(ByVal engine As ISharedContext) As ICatalog
    ' A Nothing engine gives Nothing, and a Nothing catalog list gives Nothing through the empty
    ' sequence.
    Return engine?.Catalogs.EmptyIfNull().FirstOrDefault()
  End Function
  <System.Runtime.CompilerServices.Extension()>
  Public Function ProjectName(ByVal engine As EngineContext) As String
    ' Candidates are ordered: the project config name first, then the console argument.
    Return New Func(Of String)() {Function() engine?.ProjectConfig?.ProjectName,
            Function() EntryAssembly.ConsoleArguments.Project}.Coalesce()
  End Function

  <System.Runtime.CompilerServices.Extension>
  Public Function LocalProjectDirectory(engine As EngineContext, ByVal viewName As String) As DirectoryInfo
    Dim irecord = engine?.EtlEnvironment?.ProjectDirectory
    ' No project directory returns Nothing. A directory that is not a local DirectoryInfoLocation
    ' throws, with viewName in the message.
    If irecord Is Nothing Then Return Nothing
    Dim directory = TryCast(irecord, DirectoryInfoLocation)?.Directory()
    If directory Is Nothing Then
      Throw New CronoException($"{viewName} solo lee proyectos locales: '{irecord.Localizator}' no lo es.")
    Else
      Return directory
    End If
  End Function
End Module
