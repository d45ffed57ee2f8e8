' Defines the recent-project entry for the ETL tool and the per-user settings that store such
' entries. The entry's location is turned into a folder on initialization, and the folder's
' existence decides whether the entry reports a message. EtlUserProperties adds replacements and
' an app configuration to the base settings, and it reads from and saves to the same current app
' configuration file.
Imports ValmeZo
Imports Sydadex.Sql

Namespace Sydadex.Etl

    Public Class EtlRecentProject
        Inherits RecentFile
        Implements IEtlRecentProject, IInitialize

        ''' <summary>
        ''' Converts the stored location into a directory each time it is called. Both
        ''' ObjetoReciente and RazonesBorrar go through it.
        ''' </summary>
        Public Function DirectoryInfo() As IO.DirectoryInfo Implements IEtlRecentProject.DirectoryInfo
            Return Me.Location.Localizator.ToDirectoryInfo
        End Function

        Protected Overrides Function ObjetoReciente() As Object
            Return Me.DirectoryInfo
        End Function

        ''' <summary>
        ''' Returns a formatted message naming the full path when the folder is missing, and Nothing
        ''' when the folder exists.
        ''' </summary>
        Protected Overrides Function RazonesBorrar() As String
            If Not Me.DirectoryInfo.Exists Then Return String.Format(ValmeZo.Language.Literals.TheFolderParameterBetweenQuotesDoesNotExist, Me.DirectoryInfo.FullName)
            Return Nothing
        End Function

        ''' <summary>
        ''' Older entries may hold a file location. Such a location is replaced by the location of
        ''' the file's parent directory, so that DirectoryInfo resolves to the folder and not to the
        ''' file.
        ''' </summary>
        Public Sub Initialize(opt As InitializationOptions) Implements IInitialize.Initialize
            If TypeOf Location Is FileLocation Then
                Location = Location.Localizator.ToFileInfo(Nothing).Directory.ToDirectoryLocation
            End If
        End Sub
    End Class

    <SDL("ETL USER PROPERTIES")>
    <ObsoleteName("USER PROPERTIES")>
    Public Class EtlUserProperties
        Inherits UserProperties(Of EtlRecentProject)

        <ObsoleteName("Variables")> Public Property Replacements As New List(Of Replacement)
        Public Property Configuration As New AppConfiguration

        Protected Overrides ReadOnly Property FicheroSettings As IO.FileInfo
            Get
                Return ValmeZo.Files.CurrentAppConfiguration
            End Get
        End Property

        ''' <summary>
        ''' Reads from the same file that FicheroSettings returns, so reading and the base settings
        ''' handling use one file.
        ''' </summary>
        Public Shadows Shared Function Read() As EtlUserProperties
            Return UserProperties(Of EtlRecentProject).Read(Of EtlUserProperties)(ValmeZo.Files.CurrentAppConfiguration)
        End Function

    End Class

End Namespace
