' Wraps one data row that names a documentation file: Location comes from the "Location" column,
' Name from "NameWithoutExtension", and DirectoryName from the parent directory of that location.
Imports Sydadex.Sql

Public Class GithubDocumentationPage
    Property Location As FileLocation
    Property Name As String
    Property DirectoryName As String

    Private _Markdown As String

    Sub New(row As DataRow)
        Me.Location = row.GetItem(Of String)("Location").ToFileLocation
        Me.Name = row.GetItem(Of String)("NameWithoutExtension")
        Me.DirectoryName = Me.Location.ParentDirectory.DirectoryName
    End Sub

    Public ReadOnly Property Markdown As String
        Get
            ' Backed by _Markdown, so the file is read through TryReadAllText only while that
            ' field is still unset.
            Return _Markdown.SetIfNull(Function() Location.TryReadAllText)
        End Get
    End Property
End Class
