' Supplies the default grid columns for statements shown under the "other" grouping: name, type,
' and the metadata of the file that holds the statement. Columns bind to StatementInfo, either
' directly or through its nested SydadexFile.
Imports ValmeZo.Language.Literals
Imports DevExpress.Data

Namespace Sydadex.Etl
    Public Class OtherColumns
        Inherits GridColumnCollectionBase

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal items As IEnumerable(Of GridColumnInfo))
            MyBase.New(items)
        End Sub

        ''' <summary>
        ''' Column order here is display order. Only the File column sets a sort, so rows start
        ''' ordered by file path.
        ''' </summary>
        Protected Overrides Sub AddDefaultColumns()
            Me.Add(New GridColumnInfo(Name, NameOf(StatementInfo.Name)) With {.CellTemplate = Resources("StatementInfoNameCellTemplate")})
            Me.Add(New GridColumnInfo(Type, NameOf(StatementInfo.Type)))
            ' With SortIndex 0 the file path is the primary sort key when the grid first loads.
            Me.Add(New GridColumnInfo(File, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FilePath)}") With {.SortOrder = ColumnSortOrder.Ascending, .SortIndex = 0})
            ' N0 shows the byte count with digit grouping and no decimals.
            Me.Add(New GridColumnInfo(FileSizeBytesBetweenParentheses, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileSize)}") With {.DisplayFormat = "N0", .Width = 35})
            Me.Add(New GridColumnInfo(CreationDate, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileCreationTime)}"))
            Me.Add(New GridColumnInfo(LastModification, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileLastWriteTime)}"))
        End Sub
    End Class
End Namespace
