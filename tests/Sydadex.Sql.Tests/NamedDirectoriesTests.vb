' Writes a named directory map to the shared file and checks that Directories reads it back by
' name, restoring or deleting the file afterward.
Imports System.IO
Imports Sydadex.Sql

Public Class NamedDirectoriesTests

    <Fact>
    Public Sub SavedNamedDirectories_AreReadBackByName()
        ' The options panel writes its list to NamedDirectoriesFile and reads Directories.NamedDirectories.
        Dim f = Directories.NamedDirectoriesFile
        Dim previous = If(f.Exists, File.ReadAllText(f.FullName), Nothing)
        Try
            Dim saved As New StringDictionary(Of String)
            saved("proyectos") = "/srv/proyectos"
            f.Directory.Create()
            ' The map is written in its CronoSerialize form, the format NamedDirectories reads.
            f.WriteText(saved.CronoSerialize)
            Assert.Equal("/srv/proyectos", Directories.NamedDirectories("proyectos"))
        Finally
            If previous Is Nothing Then f.Delete() Else File.WriteAllText(f.FullName, previous)
        End Try
    End Sub

End Class
