Imports System.IO

Partial Public Module Directories

    ''' <summary>The user's own named directories (written by the options panel; NamedDirectories reads them too).</summary>
    Public ReadOnly Property NamedDirectoriesFile As FileInfo
        Get
            Dim folder = If(UserApplicationDataDirectory, New DirectoryInfo(Path.GetTempPath))
            Return New FileInfo(Path.Combine(folder.FullName, "NamedDirectories.txt"))
        End Get
    End Property

    ''' <summary>The named directories saved in NamedDirectoriesFile, or Nothing.</summary>
    Private Function SavedNamedDirectories() As StringDictionary(Of String)
        Dim f = NamedDirectoriesFile
        If Not f.Exists Then Return Nothing
        Return File.ReadAllText(f.FullName).TrySydadexDeserialize(Of StringDictionary(Of String))
    End Function

End Module
