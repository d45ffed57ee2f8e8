Imports ValmeZo.Language.Literals
Imports DevExpress.Data

Namespace Sydadex.Etl
    Public Class ImplementationColumns
        Inherits GridColumnCollectionBase

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal items As IEnumerable(Of GridColumnInfo))
            MyBase.New(items)
        End Sub

        ''' <summary>
        ''' Rows sort by file path ascending by default. Paths are built with NameOf, so the File
        ''' column binds to "SydadexFile.FilePath" and a renamed property fails at compile time.
        ''' </summary>
        Protected Overrides Sub AddDefaultColumns()
            Me.Add(New GridColumnInfo(Name, NameOf(StatementInfo.Name)) With {.CellTemplate = Resources("StatementInfoNameCellTemplate")})
            Me.Add(New GridColumnInfo(File, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FilePath)}") With {.SortOrder = ColumnSortOrder.Ascending, .SortIndex = 0})
            ' N0 shows whole bytes with group separators, for example 1234567 as "1,234,567" in an
            ' en-US culture.
            Me.Add(New GridColumnInfo(FileSizeBytesBetweenParentheses, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileSize)}") With {.DisplayFormat = "N0", .Width = 35})
            Me.Add(New GridColumnInfo(CreationDate, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileCreationTime)}"))
            Me.Add(New GridColumnInfo(LastModification, $"{NameOf(StatementInfo.SydadexFile)}.{NameOf(SydadexFile.FileLastWriteTime)}"))
        End Sub
    End Class
End Namespace
