' Holds the analysis user settings, read once into a shared instance from a settings file that
' differs between the viewer and the full application. A new instance starts in read-only mode
' only under the viewer. Each catalog's preferred language is read and stored through the
' recent-catalog store and is not serialized.
Imports ValmeZo
Imports Sydadex.Sql

<SDL("ANALYSIS USER PROPERTIES"), ObsoleteName("USER PROPERTIES")>
Public Class AnalysisUserProperties
    Inherits UserProperties(Of AnalysisRecentFile)

    <Obsolete("Borrar pronto")>
    Private firstTime As Boolean

    Private _ReadOnlyMode As Boolean

    ''' <summary>
    ''' This is set when the type is first used, so the settings file is read once per process, and
    ''' Read picks the file through _FicheroSettings.
    ''' </summary>
    Private Shared _Current As AnalysisUserProperties = Read()
    Public Shared ReadOnly Property Current As AnalysisUserProperties
        Get
            Return _Current
        End Get
    End Property

    Public Sub New()
        MyBase.New()
        ReadOnlyMode = EntryAssembly.IsSydadexViewer
        firstTime = True
    End Sub


    Public Overloads Property ReadOnlyMode As Boolean
        Get
            Return _ReadOnlyMode
        End Get

        Set(value As Boolean)
            ' The constructor sets firstTime back to True after its own assignment. So outside the
            ' viewer, the first assignment after construction stores false even when it passes
            ' true; later assignments keep their value.
            If Not EntryAssembly.IsSydadexViewer AndAlso value AndAlso firstTime Then value = False
            _ReadOnlyMode = value
            firstTime = False
        End Set
    End Property

    <NoSerialize>
    Default Public Overloads Property IdiomaPreferidoDelCatalogo(cat As ICommonCatalog) As Common.Languages
        Get
            ' A Nothing catalog reads as Unknown, and assigning to one is ignored.
            If cat Is Nothing Then Return Languages.Unknown
            Return RecentCatalog.GetCatalogPreferredLanguage(cat)
        End Get
        Set(value As Common.Languages)
            If cat Is Nothing Then Return
            RecentCatalog.ChangeCatalogPreferredLanguage(cat, value)
        End Set
    End Property

    Private Shared ReadOnly Property _FicheroSettings As IO.FileInfo
        Get
            If EntryAssembly.IsSydadexViewer Then Return Files.AnalysisViewerConfiguration
            Return Files.AnalysisConfiguration
        End Get
    End Property

    Protected Overrides ReadOnly Property FicheroSettings As IO.FileInfo
        Get
            Return _FicheroSettings
        End Get
    End Property

    Private Shadows Shared Function Read() As AnalysisUserProperties
        Return UserProperties(Of AnalysisRecentFile).Read(Of AnalysisUserProperties)(_FicheroSettings)
    End Function

End Class
