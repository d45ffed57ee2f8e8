Imports ValmeZo.Language
Imports DevExpress.Data

Namespace Sydadex.Etl
    Public Class JobColumns
        Inherits GridColumnCollectionBase

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub New(ByVal items As IEnumerable(Of GridColumnInfo))
            MyBase.New(items)
        End Sub

        ''' <summary>
        ''' Binds directly to FileJob members with no nested path. No default sort is set, unlike
        ''' the statement grids.
        ''' </summary>
        Protected Overrides Sub AddDefaultColumns()
            Me.Add(New GridColumnInfo(File, NameOf(FileJob.FileInfo)) With {.CellTemplate = Resources("FileJobTemplate")})
            ' N0 drops decimals and groups digits. The width is fixed narrow at 35.
            Me.Add(New GridColumnInfo(FileSizeBytesBetweenParentheses, NameOf(FileJob.Length)) With {.DisplayFormat = "N0", .Width = 35})
            Me.Add(New GridColumnInfo(CreationDate, NameOf(FileJob.CreationTime)))
            Me.Add(New GridColumnInfo(LastModification, NameOf(FileJob.LastWriteTime)))
        End Sub
    End Class
End Namespace
