Imports ValmeZo.Language.Literals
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
        ''' Binds directly to the FileInfo members of the job files (MainViewModel.GridItems) with no nested path. No default sort is set, unlike
        ''' the statement grids.
        ''' </summary>
        Protected Overrides Sub AddDefaultColumns()
            Me.Add(New GridColumnInfo(File, NameOf(IO.FileInfo.Name)) With {.CellTemplate = Resources("FileJobTemplate")})
            ' N0 drops decimals and groups digits. The width is fixed narrow at 35.
            Me.Add(New GridColumnInfo(FileSizeBytesBetweenParentheses, NameOf(IO.FileInfo.Length)) With {.DisplayFormat = "N0", .Width = 35})
            Me.Add(New GridColumnInfo(CreationDate, NameOf(IO.FileInfo.CreationTime)))
            Me.Add(New GridColumnInfo(LastModification, NameOf(IO.FileInfo.LastWriteTime)))
        End Sub
    End Class
End Namespace
