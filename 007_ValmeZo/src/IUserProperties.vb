' Exposes recent files. The Out modifier on T lets an instance for a RecentFile subtype be used as
' one for RecentFile.
Imports Sydadex.Sql

Public Interface IUserProperties(Of Out T As RecentFile)

    <ObsoleteName("ArchivosRecientes")> 'OBSOLETEEN2015
    ReadOnly Property RecentFiles As IEnumerable(Of T)

End Interface
