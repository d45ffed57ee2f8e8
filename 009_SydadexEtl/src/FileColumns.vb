Imports ValmeZo
Imports ValmeZo.Language

Namespace Sydadex.Etl
Public Class FileColumns
    Inherits GridColumnCollectionBase

    ''' <summary>
    ''' The default columns are added by the base constructor, before any saved items.
    ''' </summary>
    Public Sub New()
    End Sub

    Public Sub New(items As IEnumerable(Of GridColumnInfo))
        MyBase.New(items)
    End Sub

    Protected Overrides Sub AddDefaultColumns()
        ' Each Id is the FileMetadata property name. Renaming that property detaches the saved
        ' settings of its column.
        Add(New GridColumnInfo(Literals.File, NameOf(FileMetadata.FilePath)) With
            {.CellTemplate = Resources.Item("SydadexFileNameCellTemplate")})

        Add(New GridColumnInfo(Literals.FileSizeBytesBetweenParentheses, NameOf(FileMetadata.FileSize)) With
            {.DisplayFormat = "N0", .Width = 35})

        Add(New GridColumnInfo(Literals.CreationDate, NameOf(FileMetadata.FileCreationTime)))
        Add(New GridColumnInfo(Literals.LastModification, NameOf(FileMetadata.FileLastWriteTime)))

        Add(New GridColumnInfo(Literals.HasErrors, NameOf(FileMetadata.HasErrors)))
    End Sub

End Class
End Namespace
