' Builds a table with one row per file in the directory named by DirectoryName, which must be set
' before Table is called.
Imports Sydadex.Sql

<Name("ReadDirectoryFiles")>
Public Class DirectoryFilesCustomTable
    Implements ITableFunction

    Public Property DirectoryName As String

    Public Function Table(config As ISharedContext) As DataTable _
    Implements ITableFunction.Table
        Dim _directory = DirectoryName.ToDirectoryInfo
        Dim _result As New DataTable
        _result.AddColumn(Of String)("Filename")
        _result.AddColumn(Of Long)("Length")
        _result.AddColumn(Of Date)("ModificationDate")

        For Each _file In _directory.GetFiles
            ' Values follow the column order added above, so reordering either side misaligns the
            ' rows.
            _result.Rows.Add(_file.Name, _file.Length, _file.ModificationDate)
        Next

        Return _result
    End Function
End Class
