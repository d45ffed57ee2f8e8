' Supplies the default grid columns for table statements: name, type, file path, size and dates
' taken from the nested SydadexFile, plus a catalog reference count. Rows start ordered by file
' path ascending.
Imports ValmeZo.Language.Literals
Imports DevExpress.Data

Namespace Sydadex.Etl
    Public Class TableColumns
        Inherits GridColumnCollectionBase

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal items As IEnumerable(Of GridColumnInfo))
            MyBase.New(items)
        End Sub

        ''' <summary>
        ''' Unlike the procedure and "other" grids, this grid narrows the Type column and adds a
        ''' final Catalogs column.
        ''' </summary>
        Protected Overrides Sub AddDefaultColumns()
            Me.Add(New GridColumnInfo(Name, NameOf(StatementInfo.Name)) With {.CellTemplate = Resources("StatementInfoNameCellTemplate")})
            Me.Add(New GridColumnInfo(Type, NameOf(StatementInfo.Type)) With {.Width = 35})
            Me.Add(New GridColumnInfo(File, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FilePath)}") With {.SortOrder = ColumnSortOrder.Ascending, .SortIndex = 0})
            Me.Add(New GridColumnInfo(FileSizeBytesBetweenParentheses, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileSize)}") With {.DisplayFormat = "N0", .Width = 35})
            Me.Add(New GridColumnInfo(CreationDate, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileCreationTime)}"))
            Me.Add(New GridColumnInfo(LastModification, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileLastWriteTime)}"))
            ' Binds to a TableStatementInfo member, so this path resolves only for rows that are
            ' table statements.
            Me.Add(New GridColumnInfo(Catalogs, NameOf(TableStatementInfo.CatalogsWithReferenceCount)) With {.Width = 35})
        End Sub
    End Class
End Namespace
