' Copies every embedded resource stored under a directory path out to a folder on disk. The path
' comes from the Description attribute of the type argument T, and each entry keeps its path
' relative to that directory.
Imports System.IO
Imports System.Reflection
Imports Sydadex.Sql

Public MustInherit Class DirectoryResource(Of T)
    Implements IStatic

    Public Shared ReadOnly Property Assembly As Reflection.Assembly
        Get
            Return GetType(T).Assembly
        End Get
    End Property

    Public Shared Sub ExtractTo(out As DirectoryInfo)
        Dim resourceDirectoryPath = GetType(T).GetAttribute(Of DescriptionAttribute).Description
        Dim resource As New ResourceBuilder(DirectoryResource(Of T).Assembly)

        Dim all = resource.Entries.Where(Function(e) e.Path.StartsWith(resourceDirectoryPath & "\")).ToList
        If all.Count = 0 Then Throw New SydadexException(String.Format(Language.Literals.ResourceDirectoryNotExistsParameterBetweenQuotes, resourceDirectoryPath))
        For Each entry In all
            ' Drops the prefix and its backslash, so with prefix "Docs" the entry "Docs\a\b.txt"
            ' becomes "a\b.txt" below the output folder.
            Dim relative$ = entry.Path.Substring(resourceDirectoryPath.Length + 1)
            Dim file = out.Combine(relative)
            resource.CopyTo(file, entry)
        Next
    End Sub

End Class
