Imports Sydadex.Sql

' Marker interfaces: the kinds the Sydadex$ and crono$ views are grouped by (the Sql side holds the
' crono$ kinds StableCronoView, MetadataCronoView, MetadataDatabaseCronoView, DatabaseCronoView...).

''' <summary>
''' A Sydadex$ view that reads files or other ETL sources into a table.
''' </summary>
Public Interface EtlSydadexView
End Interface

''' <summary>
''' A crono$ view that reads the file or address in Location.
''' </summary>
Public Interface EtlCronoView
End Interface

''' <summary>
''' A Sydadex$ view whose rows do not depend on the connection.
''' </summary>
Public Interface StableSydadexView
End Interface

''' <summary>
''' A Sydadex$ view over the project's own code (models, statements, workflows).
''' </summary>
Public Interface MetadataProjectSydadexView
End Interface

''' <summary>
''' A crono$ view over the project's own code.
''' </summary>
Public Interface MetadataProjectCronoView
End Interface

''' <summary>
''' A Sydadex$ view over the metadata of the connected database.
''' </summary>
Public Interface MetadataDatabaseSydadexView
End Interface

Namespace Global.Sydadex.Sql
    ''' <summary>
    ''' A Sydadex$ view over the state of the connected database server (the files write it
    ''' Sydadex.Sql.DatabaseSydadexView, beside the crono$ kinds).
    ''' </summary>
    Public Interface DatabaseSydadexView
    End Interface
End Namespace
