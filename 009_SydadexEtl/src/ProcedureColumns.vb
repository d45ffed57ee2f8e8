' Supplies the default grid columns for procedure statements: the statement's name and type, then
' path, size and dates read from the statement's SydadexFile. The layout matches the other
' statement grids, and rows are initially ordered by file path.
Imports ValmeZo.Language.Literals
Imports DevExpress.Data

Namespace Sydadex.Etl
    Public Class ProcedureColumns
        Inherits GridColumnCollectionBase

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal items As IEnumerable(Of GridColumnInfo))
            MyBase.New(items)
        End Sub

        ''' <summary>
        ''' The Name column reuses the shared StatementInfoNameCellTemplate resource, so procedure
        ''' names render like names in the other statement grids.
        ''' </summary>
        Protected Overrides Sub AddDefaultColumns()
            Me.Add(New GridColumnInfo(Name, NameOf(StatementInfo.Name)) With {.CellTemplate = Resources("StatementInfoNameCellTemplate")})
            Me.Add(New GridColumnInfo(Type, NameOf(StatementInfo.Type)))
            ' This is the only column with a sort, so the initial order is by file path ascending.
            Me.Add(New GridColumnInfo(File, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FilePath)}") With {.SortOrder = ColumnSortOrder.Ascending, .SortIndex = 0})
            ' The size comes from the nested SydadexFile, so the path reads
            ' "SydadexFile.FileSize". N0 groups digits with no decimals.
            Me.Add(New GridColumnInfo(FileSizeBytesBetweenParentheses, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileSize)}") With {.DisplayFormat = "N0", .Width = 35})
            ' Both date columns read timestamps from the nested SydadexFile, not from the
            ' statement itself.
            Me.Add(New GridColumnInfo(CreationDate, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileCreationTime)}"))
            Me.Add(New GridColumnInfo(LastModification, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileLastWriteTime)}"))
        End Sub
    End Class
End Namespace
