' Holds one column pair of a foreign key, filled by ItemInfo from a row whose column names match
' the ForeignKeys enum.
Imports Sydadex.Sql.CoreModule
Imports Sydadex.Sql
Imports System.Text.Json.Serialization

Public Class ForeignKeyColumnMetadata
    Inherits ItemInfo(Of CronoViews.ForeignKeys)

    Public Property OrdinalPosition As Integer
    Public Property ColumnName As String
    Public Property ReferencedColumnName As String

    Public Sub New(row As DataRow)
        MyBase.New(row)
    End Sub

End Class
