' Sets the default grid columns for the files view. They show path, size in bytes, creation and
' modification times, and the error flag, each bound by property name to SydadexFile.
Imports ValmeZo
Imports ValmeZo.Language.Literals

Namespace Sydadex.Etl
Public Class FileColumns
    Inherits GridColumnCollectionBase

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Saved columns passed here only change the layout of matching defaults; they never add new
    ''' columns.
    ''' </summary>
    Public Sub New(items As IEnumerable(Of GridColumnInfo))
        MyBase.New(items)
    End Sub

    Protected Overrides Sub AddDefaultColumns()
        Add(New GridColumnInfo(Literals.File, NameOf(SydadexFile.FilePath)) With
            {.CellTemplate = Resources.Item("SydadexFileNameCellTemplate")})

        Add(New GridColumnInfo(Literals.FileSizeBytesBetweenParentheses, NameOf(SydadexFile.FileSize)) With
            {.DisplayFormat = "N0", .Width = 35})

        Add(New GridColumnInfo(Literals.CreationDate, NameOf(SydadexFile.FileCreationTime)))
        Add(New GridColumnInfo(Literals.LastModification, NameOf(SydadexFile.FileLastWriteTime)))

        Add(New GridColumnInfo(Literals.HasErrors, NameOf(SydadexFile.HasErrors)))
    End Sub

End Class
End Namespace
